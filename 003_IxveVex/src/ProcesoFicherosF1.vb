Imports System.Data.SqlClient
Imports System.Globalization
Imports System.IO
Imports System.Xml

''' <summary>
''' The processing step of the invoice XML screens (FacturasXml, FacturasXml2017, FacturasXmlTD,
''' FacturasXmlV3 and FacturasXml_2017_GAS), after FacturasXml_GAS.ProcesaFicheroXML. Rows in
''' state Rechazado are filed under Rechazados. Open rows whose incident is not 1, 2 or 3 are
''' processed: an invoice without meters (an electricity OtrasFacturas, a gas factura without
''' listamedidores) is stored in FacturasVariosXML with one FacturasVariosLineasXML row per
''' concept and filed under FacturasVariosXML\Aceptados. An invoice with meters gets, in the gas
''' routine's order: the supplier check (EmpresasDistribuidoras), the customer found by its
''' CUPS, the Contadores row (CrearContador), the reading check and, on the gas screen, the
''' purchase rows and the canon of the gas concepts (CanonFinca and Abonados.canon), the checks
''' against the customer's last reading (incidents 4, 5, 12), the checks 7 (no IVA), 8 (meter
''' serial), 11 (short two-month period), 13 (tariff) and 14 (meter adjustment), the incident
''' stored in FacturasXML, the reading written to LECTURAS for normal (N) invoices (and R ones
''' with RectificativaSinAbono), on the gas screen the extra lines, the ControlClientesDFacturas
''' row, the Procesado mark and the file filed under Aceptados. Each screen first checks that the file still reads as its own
''' version's message.
''' </summary>
Public Module ProcesoFicherosF1

    ''' <summary>One concept line of an invoice.</summary>
    Public Class ConceptoF1
        Public Codigo As String = ""
        Public Descripcion As String = ""
        Public Unidades As Double
        Public Importe As Double
        Public Porcentaje As Double
    End Class

    ''' <summary>One invoice's key, its totals and its meter reading, by period P1 to P6 (index 1 to 6).</summary>
    Public Class LecturaFicheroF1
        Public NumFactura As String = ""
        Public CodEmisora As String = ""
        Public CodDestino As String = ""
        Public TipoFichero As String = ""
        Public PseudoFactura As String = ""
        Public Cups As String = ""
        Public FechaFactura As Date
        Public ClaseFact As String = "N"
        Public TipoFactura As String = ""
        Public Tarifa As String = ""
        Public Remesa As String = ""
        Public ImporteTotal, BaseImponible, CuotaIva As Double
        Public Iva As Integer
        Public SinMedidas As Boolean
        Public TipoAparato As String = ""
        Public TipoLectura As String = ""
        Public NumSerieAparato As String = ""
        Public NumSerieContador As String = ""
        Public Conceptos As New List(Of ConceptoF1)
        Public ImporteCanon As Double
        Public FechaDesdeCanon, FechaHastaCanon As Date
        Public FechaDesde As Date
        Public FechaHasta As Date
        Public ConLecturas As Boolean
        Public ActivaAnterior(6), ActivaActual(6), ActivaConsumo(6) As Double
        Public ReactivaAnterior(6), ReactivaActual(6), ReactivaConsumo(6) As Double
        Public SalidaAnterior(6), SalidaActual(6), SalidaConsumo(6) As Double
        Public Maximetro(6) As Double
        Public Iva2 As Integer
        Public Ajuste As Double
        Public CodAjuste As String = ""
        Public ConsumoAdicional, FactorConversion, ConsumoKwh, FactorConversionAdicional, KwhAdicional As Double
        Public CaudalConsumido As Integer
        Public SegundoAparato As String = ""
        Public FechaBoe As Date
        Public Nif As String = ""
    End Class

    ''' <summary>The company and screen settings the gas routine reads, for one grid row and its invoice.</summary>
    Public Class AjustesF1
        Public NoGrabarLectura, NoCompararFecha, NoCompararLectura, CrearContador, AltasDirectas As Integer
        Public RectificativaSinAbono, SinAjustes As Integer
    End Class

    ''' <summary>
    ''' Reads an electricity F1 message: the FacturaATR or OtrasFacturas whose NumeroFactura or
    ''' CodigoFiscalFactura is numFactura (the first one when empty or not found), the sender, receiver and process from
    ''' the header, the invoice's CUPS, date, type, tariff, remittance, total and IVA, its meters
    ''' (the first Aparato's Tipo and NumeroSerie; the serial of the one read last) and every
    ''' Integrador of its Medidas: AE active, R1 reactive, AS exported energy, PM maximeter. The
    ''' period is the last digit of CodigoPeriodo (a single-period code ending in 0 is P1). The
    ''' Integradores' AjustePorIntegrador add up to the adjustment (the first CodigoMotivoAjuste
    ''' is its code). An OtrasFacturas has no meters; its Concepto elements become the concept lines.
    ''' </summary>
    Public Function LeerLecturaElectricidad(ByVal xml As String, ByVal numFactura As String, ByVal pseudoFactura As String) As LecturaFicheroF1
        Dim doc As New XmlDocument
        doc.XmlResolver = Nothing
        doc.LoadXml(xml)
        Dim l As New LecturaFicheroF1
        l.CodEmisora = TextoF1(doc.DocumentElement, ".//*[local-name()='CodigoREEEmpresaEmisora']")
        l.CodDestino = TextoF1(doc.DocumentElement, ".//*[local-name()='CodigoREEEmpresaDestino']")
        l.TipoFichero = TextoF1(doc.DocumentElement, ".//*[local-name()='CodigoDelProceso']")
        Dim facturas As XmlNodeList = doc.SelectNodes("//*[local-name()='FacturaATR' or local-name()='OtrasFacturas']")
        Dim factura As XmlNode = If(facturas.Count > 0, facturas(0), doc.DocumentElement)
        For Each f As XmlNode In facturas
            If numFactura <> "" AndAlso (TextoF1(f, ".//*[local-name()='NumeroFactura']") = numFactura OrElse TextoF1(f, ".//*[local-name()='CodigoFiscalFactura']") = numFactura) Then factura = f : Exit For
        Next
        l.NumFactura = TextoF1(factura, ".//*[local-name()='NumeroFactura']")
        l.Cups = TextoF1(factura, ".//*[local-name()='CUPS']")
        l.FechaFactura = FechaF1(TextoF1(factura, ".//*[local-name()='FechaFactura']"))
        l.ClaseFact = TextoF1(factura, ".//*[local-name()='DatosGeneralesFactura']/*[local-name()='TipoFactura']")
        l.TipoFactura = l.ClaseFact
        l.Tarifa = TextoF1(factura, ".//*[local-name()='TarifaATRFact']")
        l.Remesa = TextoF1(factura, ".//*[local-name()='IdRemesa']")
        l.ImporteTotal = NumeroF1(TextoF1(factura, ".//*[local-name()='ImporteTotalFactura']"))
        Dim iva As XmlNode = factura.SelectSingleNode(".//*[local-name()='IVA']")
        If iva IsNot Nothing Then
            l.BaseImponible = NumeroF1(TextoF1(iva, "*[local-name()='BaseImponible']"))
            l.Iva = CInt(NumeroF1(TextoF1(iva, "*[local-name()='Porcentaje']")))
            l.CuotaIva = NumeroF1(TextoF1(iva, "*[local-name()='Importe']"))
        End If
        l.SinMedidas = factura.LocalName = "OtrasFacturas"
        For Each concepto As XmlNode In factura.SelectNodes(".//*[local-name()='Concepto']")
            Dim c As New ConceptoF1
            c.Codigo = TextoF1(concepto, "*[local-name()='TipoConcepto']")
            c.Descripcion = c.Codigo
            c.Unidades = NumeroF1(TextoF1(concepto, "*[local-name()='UnidadesConcepto']"))
            c.Importe = NumeroF1(TextoF1(concepto, "*[local-name()='ImporteTotalConcepto']"))
            l.Conceptos.Add(c)
        Next
        Dim ultimaLectura As Date = Date.MinValue
        For Each aparato As XmlNode In factura.SelectNodes(".//*[local-name()='Aparato']")
            If l.TipoAparato = "" AndAlso l.NumSerieAparato = "" Then
                l.TipoAparato = TextoF1(aparato, "*[local-name()='Tipo']")
                l.NumSerieAparato = TextoF1(aparato, "*[local-name()='NumeroSerie']")
                l.NumSerieContador = l.NumSerieAparato
            End If
            For Each fecha As XmlNode In aparato.SelectNodes(".//*[local-name()='LecturaHasta']/*[local-name()='FechaHora']")
                If FechaF1(fecha.InnerText.Trim()) > ultimaLectura Then
                    ultimaLectura = FechaF1(fecha.InnerText.Trim())
                    l.NumSerieContador = TextoF1(aparato, "*[local-name()='NumeroSerie']")
                End If
            Next
        Next
        For Each integrador As XmlNode In factura.SelectNodes(".//*[local-name()='Integrador']")
            Dim codigo As String = TextoF1(integrador, "*[local-name()='CodigoPeriodo']")
            Dim p As Integer = If(codigo = "", 1, Val(codigo.Substring(codigo.Length - 1)))
            If p < 1 OrElse p > 6 Then p = 1
            Dim desde As XmlNode = integrador.SelectSingleNode("*[local-name()='LecturaDesde']")
            Dim hasta As XmlNode = integrador.SelectSingleNode("*[local-name()='LecturaHasta']")
            If desde Is Nothing OrElse hasta Is Nothing Then Continue For
            Dim anterior As Double = NumeroF1(TextoF1(desde, "*[local-name()='Lectura']"))
            Dim actual As Double = NumeroF1(TextoF1(hasta, "*[local-name()='Lectura']"))
            Dim calculado As String = TextoF1(integrador, "*[local-name()='ConsumoCalculado']")
            Dim consumo As Double = If(calculado <> "", NumeroF1(calculado), actual - anterior)
            l.Ajuste += NumeroF1(TextoF1(integrador, "*[local-name()='Ajuste']/*[local-name()='AjustePorIntegrador']"))
            If l.CodAjuste = "" Then l.CodAjuste = TextoF1(integrador, "*[local-name()='Ajuste']/*[local-name()='CodigoMotivoAjuste']")
            Select Case TextoF1(integrador, "*[local-name()='Magnitud']")
                Case "AE"
                    l.ActivaAnterior(p) = anterior : l.ActivaActual(p) = actual : l.ActivaConsumo(p) = consumo
                    If Not l.ConLecturas Then
                        l.FechaDesde = FechaF1(TextoF1(desde, "*[local-name()='FechaHora']"))
                        l.FechaHasta = FechaF1(TextoF1(hasta, "*[local-name()='FechaHora']"))
                        l.ConLecturas = True
                    End If
                Case "R1"
                    l.ReactivaAnterior(p) = anterior : l.ReactivaActual(p) = actual : l.ReactivaConsumo(p) = consumo
                Case "AS"
                    l.SalidaAnterior(p) = anterior : l.SalidaActual(p) = actual : l.SalidaConsumo(p) = consumo
                Case "PM"
                    l.Maximetro(p) = actual
            End Select
        Next
        Return l
    End Function

    ''' <summary>
    ''' Reads a gas invoice message as the gas screen does: cabecera (empresaemisora,
    ''' empresadestino, codtipomensaje); the factura whose numfactura is numFactura and, when
    ''' pseudoFactura is given, whose NumPseudoFactura matches too (else the first); its cups,
    ''' fecfactura, clasefact (N when missing), tipofactura, tipopeaje, idremesa and importetotal;
    ''' its concepts (base and rate from the first 0007, tax from the first 0008, the whole total
    ''' as base at 0 % when neither; the canon from 1911, 1912, 1928 and 1936); and its first
    ''' medidor: aparato, numseriemedidor, feclecant, feclecact, factorconver, consumokwh,
    ''' qdaplicado, ajuste, codajuste and its first numerador's lectant, lecact and consumo as P1
    ''' active energy (two medidores are merged as MezclarMedidoresF1 says); the first boe's fecboe
    ''' and numdocumento. A factura without listamedidores has no meters.
    ''' </summary>
    Public Function LeerLecturaGas(ByVal xml As String, ByVal numFactura As String, ByVal pseudoFactura As String) As LecturaFicheroF1
        Dim doc As New XmlDocument
        doc.XmlResolver = Nothing
        doc.LoadXml(xml)
        Dim l As New LecturaFicheroF1
        Dim cabecera As XmlNode = doc.SelectSingleNode("//*[local-name()='cabecera']")
        If cabecera IsNot Nothing Then
            l.CodEmisora = TextoF1(cabecera, "*[local-name()='empresaemisora']")
            l.CodDestino = TextoF1(cabecera, "*[local-name()='empresadestino']")
            l.TipoFichero = TextoF1(cabecera, "*[local-name()='codtipomensaje']")
        End If
        Dim facturas As XmlNodeList = doc.SelectNodes("//*[local-name()='factura']")
        Dim factura As XmlNode = If(facturas.Count > 0, facturas(0), doc.DocumentElement)
        For Each f As XmlNode In facturas
            If numFactura <> "" AndAlso TextoF1(f, "*[local-name()='numfactura']") = numFactura AndAlso
               (pseudoFactura = "" OrElse TextoF1(f, "*[local-name()='NumPseudoFactura']") = pseudoFactura) Then factura = f : Exit For
        Next
        l.NumFactura = TextoF1(factura, "*[local-name()='numfactura']")
        l.PseudoFactura = TextoF1(factura, "*[local-name()='NumPseudoFactura']")
        l.Cups = TextoF1(factura, "*[local-name()='cups']")
        l.FechaFactura = FechaF1(TextoF1(factura, "*[local-name()='fecfactura']"))
        If factura.SelectSingleNode("*[local-name()='clasefact']") IsNot Nothing Then l.ClaseFact = TextoF1(factura, "*[local-name()='clasefact']")
        l.TipoFactura = TextoF1(factura, "*[local-name()='tipofactura']")
        l.Tarifa = TextoF1(factura, "*[local-name()='tipopeaje']")
        l.Remesa = TextoF1(factura, "*[local-name()='idremesa']")
        If l.Remesa = "" Then l.Remesa = "0"
        l.ImporteTotal = NumeroF1(TextoF1(factura, "*[local-name()='importetotal']"))
        l.SinMedidas = factura.SelectSingleNode(".//*[local-name()='listamedidores']/*[local-name()='medidor']") Is Nothing
        Dim medidores As XmlNodeList = factura.SelectNodes(".//*[local-name()='medidor']")
        If medidores.Count > 0 Then
            Dim medidor As XmlNode = medidores(0)
            l.TipoAparato = TextoF1(medidor, "*[local-name()='aparato']")
            l.NumSerieAparato = TextoF1(medidor, "*[local-name()='numseriemedidor']")
            l.NumSerieContador = l.NumSerieAparato
            Dim ultima As Date = FechaF1(TextoF1(medidor, "*[local-name()='feclecact']"))
            For Each m As XmlNode In medidores
                If FechaF1(TextoF1(m, "*[local-name()='feclecact']")) > ultima Then
                    ultima = FechaF1(TextoF1(m, "*[local-name()='feclecact']"))
                    l.NumSerieContador = TextoF1(m, "*[local-name()='numseriemedidor']")
                End If
            Next
            l.FechaDesde = FechaF1(TextoF1(medidor, "*[local-name()='feclecant']"))
            l.FechaHasta = FechaF1(TextoF1(medidor, "*[local-name()='feclecact']"))
            For Each numerador As XmlNode In medidor.SelectNodes(".//*[local-name()='numerador']")
                l.ActivaAnterior(1) = NumeroF1(TextoF1(numerador, "*[local-name()='lectant']"))
                l.ActivaActual(1) = NumeroF1(TextoF1(numerador, "*[local-name()='lecact']"))
                l.ActivaConsumo(1) = NumeroF1(TextoF1(numerador, "*[local-name()='consumo']"))
                If Not l.ConLecturas Then l.TipoLectura = TextoF1(numerador, "*[local-name()='tipolec']")
                l.ConLecturas = True
                Exit For
            Next
            l.FactorConversion = NumeroF1(TextoF1(medidor, "*[local-name()='factorconver']"))
            l.ConsumoKwh = NumeroF1(TextoF1(medidor, "*[local-name()='consumokwh']"))
            l.CaudalConsumido = CInt(NumeroF1(TextoF1(medidor, "*[local-name()='qdaplicado']")))
            l.Ajuste = NumeroF1(TextoF1(medidor, "*[local-name()='ajuste']"))
            l.CodAjuste = TextoF1(medidor, "*[local-name()='codajuste']")
            If medidores.Count = 2 Then MezclarMedidoresF1(l, medidores(0), medidores(1))
        End If
        l.FechaBoe = FechaF1(TextoF1(factura, ".//*[local-name()='boe']/*[local-name()='fecboe']"))
        l.Nif = TextoF1(factura, "*[local-name()='numdocumento']")
        Dim con0007, con0008 As Boolean
        For Each concepto As XmlNode In factura.SelectNodes(".//*[local-name()='concepto']")
            Dim c As New ConceptoF1
            c.Codigo = TextoF1(concepto, "*[local-name()='codconcepto']")
            c.Descripcion = TextoF1(concepto, "*[local-name()='desconcepto']")
            c.Unidades = NumeroF1(TextoF1(concepto, "*[local-name()='unidad']"))
            c.Importe = NumeroF1(TextoF1(concepto, "*[local-name()='importe']"))
            c.Porcentaje = NumeroF1(TextoF1(concepto, "*[local-name()='porcentajeimpcto']"))
            l.Conceptos.Add(c)
            If c.Codigo = "0007" AndAlso Not con0007 Then
                l.BaseImponible = c.Importe : l.Iva = CInt(c.Porcentaje) : con0007 = True
            ElseIf c.Codigo = "0008" AndAlso Not con0008 Then
                l.CuotaIva = c.Importe : con0008 = True
            ElseIf c.Codigo = "1911" OrElse c.Codigo = "1912" OrElse c.Codigo = "1928" OrElse c.Codigo = "1936" Then
                l.ImporteCanon += c.Importe
                Dim fd As String = TextoF1(concepto, "*[local-name()='FecDesde']")
                Dim fh As String = TextoF1(concepto, "*[local-name()='FecHasta']")
                l.FechaDesdeCanon = If(fd <> "", FechaF1(fd), l.FechaDesde)
                l.FechaHastaCanon = If(fh <> "", FechaF1(fh), l.FechaHasta)
            End If
        Next
        If Not l.SinMedidas AndAlso l.BaseImponible = 0 AndAlso l.CuotaIva = 0 Then
            l.Iva = 0
            l.BaseImponible = l.ImporteTotal
        End If
        Return l
    End Function

    ''' <summary>
    ''' Two meters, as the gas screen merges them. When both reading dates differ they are two
    ''' consecutive periods: the window runs from the earlier start to the later end, the previous
    ''' reading and the consumption come from the earlier meter, the current reading from the later
    ''' one, whose consumption is the additional one. Otherwise both cover the same period: the
    ''' main one is the first, or the second when the first's readings add up to zero; the other is
    ''' the additional one when the second's readings are zero or the consumptions differ (else the
    ''' main one is also the additional one, as in the gas screen). The additional meter gives the
    ''' additional consumption, conversion factor and kWh; the adjustment is both meters'. A second
    ''' serial other than the first is kept to label the additional consumption.
    ''' </summary>
    Private Sub MezclarMedidoresF1(ByVal l As LecturaFicheroF1, ByVal m0 As XmlNode, ByVal m1 As XmlNode)
        Dim m() As XmlNode = {m0, m1}
        If TextoF1(m0, "*[local-name()='numseriemedidor']") <> TextoF1(m1, "*[local-name()='numseriemedidor']") Then l.SegundoAparato = TextoF1(m1, "*[local-name()='numseriemedidor']")
        Dim desde0 As Date = FechaF1(TextoF1(m0, "*[local-name()='feclecant']"))
        Dim desde1 As Date = FechaF1(TextoF1(m1, "*[local-name()='feclecant']"))
        Dim seguidos As Boolean = desde0 <> desde1 AndAlso TextoF1(m0, "*[local-name()='feclecact']") <> TextoF1(m1, "*[local-name()='feclecact']")
        Dim principal, adicional As Integer
        If seguidos Then
            principal = If(desde0 > desde1, 1, 0)
            adicional = 1 - principal
            l.FechaDesde = If(principal = 0, desde0, desde1)
            l.FechaHasta = FechaF1(TextoF1(m(adicional), "*[local-name()='feclecact']"))
        Else
            If SumaNumeradoresF1(m0, "lectant") = 0 AndAlso SumaNumeradoresF1(m0, "lecact") = 0 Then principal = 1 : adicional = 0
            If SumaNumeradoresF1(m1, "lectant") = 0 AndAlso SumaNumeradoresF1(m1, "lecact") = 0 Then principal = 0 : adicional = 1
            If SumaNumeradoresF1(m0, "consumo") <> SumaNumeradoresF1(m1, "consumo") Then principal = 0 : adicional = 1
        End If
        Dim n As XmlNode = m(principal).SelectSingleNode(".//*[local-name()='numerador']")
        If n IsNot Nothing Then
            l.ActivaAnterior(1) = NumeroF1(TextoF1(n, "*[local-name()='lectant']"))
            l.ActivaActual(1) = NumeroF1(TextoF1(n, "*[local-name()='lecact']"))
            l.ActivaConsumo(1) = NumeroF1(TextoF1(n, "*[local-name()='consumo']"))
        End If
        n = m(adicional).SelectSingleNode(".//*[local-name()='numerador']")
        If n IsNot Nothing Then
            l.ConsumoAdicional = NumeroF1(TextoF1(n, "*[local-name()='consumo']"))
            If seguidos Then l.ActivaActual(1) = NumeroF1(TextoF1(n, "*[local-name()='lecact']"))
        End If
        l.FactorConversionAdicional = NumeroF1(TextoF1(m(adicional), "*[local-name()='factorconver']"))
        l.KwhAdicional = NumeroF1(TextoF1(m(adicional), "*[local-name()='consumokwh']"))
        l.Ajuste = NumeroF1(TextoF1(m(principal), "*[local-name()='ajuste']")) + NumeroF1(TextoF1(m(adicional), "*[local-name()='ajuste']"))
        If l.CodAjuste = "" Then l.CodAjuste = TextoF1(m1, "*[local-name()='codajuste']")
    End Sub

    Private Function SumaNumeradoresF1(ByVal medidor As XmlNode, ByVal campo As String) As Double
        Dim suma As Double
        For Each n As XmlNode In medidor.SelectNodes(".//*[local-name()='numerador']")
            suma += NumeroF1(TextoF1(n, "*[local-name()='" & campo & "']"))
        Next
        Return suma
    End Function

    ''' <summary>
    ''' Processes the grid's rows as described for the module. leer turns a file, the row's
    ''' invoice number and pseudo-invoice into the invoice; esDeLaVersion tells whether the file
    ''' reads as the screen's own message (a file that does not is reported and left as it is);
    ''' ajustes gives the row's company and screen settings; tarifa gives a customer's tariff as
    ''' the XML names it (getTarifaXML) for a period starting on the given date; iniciales stores
    ''' the first reading of a customer (GrabarLecturasIniciales). conPseudoFactura marks the gas
    ''' screen: the pseudo-invoice is part of the FacturasXML key, the canon of the gas concepts is
    ''' applied, the gas columns of the reading and the extra lines are written. As the gas screen
    ''' does, an invoice with meters needs its distributor in EmpresasDistribuidoras, its customer
    ''' is the one with its CUPS (the Alta one first), largo (demasiadoLargo) stops a reading that
    ''' does not read as a number with a warning, and compras writes the purchase rows
    ''' (ReciboGraficoCompras, FacturaPeajeCompras) with the customer's row and the supplier.
    ''' </summary>
    Public Sub ProcesarFicherosF1(ByVal origen As Object, ByVal leer As Func(Of String, String, String, LecturaFicheroF1),
                                  ByVal esDeLaVersion As Func(Of String, Boolean), ByVal ajustes As Func(Of DataRow, LecturaFicheroF1, AjustesF1),
                                  ByVal tarifa As Func(Of Integer, Date, String), ByVal iniciales As Action(Of DataTable, DataRow),
                                  ByVal conPseudoFactura As Boolean, Optional ByVal largo As Func(Of String, Boolean) = Nothing,
                                  Optional ByVal compras As Action(Of LecturaFicheroF1, DataRow, Integer) = Nothing)
        Dim tabla As DataTable = If(TypeOf origen Is DataView, CType(origen, DataView).ToTable(), CType(origen, DataTable))
        Dim dtIncidencias As New DataTable
        Dim adpIncidencias As New SqlDataAdapter(New SqlCommand("SELECT * FROM IncidenciasXMLFacturas", db))
        adpIncidencias.Fill(dtIncidencias)
        If db.State <> ConnectionState.Open Then db.Open()

        For Each row As DataRow In tabla.Rows
            Dim xml As String = row("Fichero").ToString
            Dim nombre As String = row("Nombre Fichero").ToString
            If row("Estado").ToString = "Rechazado" Then
                ArchivarF1(xml, "FacturasXML", "Rechazados", nombre)
                Continue For
            End If
            Dim codigo As Integer = If(IsDBNull(row("CodigoIncidencia")), 0, CInt(row("CodigoIncidencia")))
            If row("Estado").ToString <> "Abierto" OrElse codigo = 1 OrElse codigo = 2 OrElse codigo = 3 Then Continue For
            If Not esDeLaVersion(xml) Then
                MessageBox.Show("El fichero " & nombre & " no es el tipo de fichero esperado.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Continue For
            End If
            If codigo <> 10 Then codigo = 0
            Dim texto As String = row("TextoIncidencia").ToString
            Dim numFactura As String = If(tabla.Columns.Contains("FacturaATR"), row("FacturaATR").ToString, If(tabla.Columns.Contains("NumFactura"), row("NumFactura").ToString, ""))
            Dim pseudo As String = If(tabla.Columns.Contains("Pseudofactura"), row("Pseudofactura").ToString, "")
            Dim l As LecturaFicheroF1 = leer(xml, numFactura, pseudo)
            Dim cliente As Integer = CInt(Val(row("Codigo Cliente").ToString))

            ' An invoice without meters is stored as a miscellaneous invoice and filed apart.
            If l.SinMedidas Then
                GrabarFacturaVariosF1(l, cliente)
                MarcarFacturaF1(l, "Estado='Procesado'", Nothing, conPseudoFactura)
                ArchivarF1(xml, "FacturasVariosXML", "Aceptados", nombre)
                Continue For
            End If

            Dim proveedor As Object = ProveedorF1(l.CodEmisora)
            If proveedor Is Nothing Then
                MessageBox.Show("La distribuidora con código " & l.CodEmisora & " no tiene un proveedor asociado", "Welnerio")
                Continue For
            End If
            Dim abonado As DataRow = AbonadoF1(If(l.Cups <> "", l.Cups, row("CUPS").ToString))
            If abonado Is Nothing Then
                MessageBox.Show("No se encontró ningún abonado con ese CUPS", "Welnerio")
                Exit Sub
            End If
            cliente = CInt(abonado("CodAbonado"))
            If abonado("PeriodoFacturacion").ToString = "" Then
                MessageBox.Show("El cliente con código " & cliente & " no tiene asignado un periodo de facturación.", "Welnerio")
                Continue For
            End If
            Dim meses As Integer = If(IsDBNull(abonado("meses")), 0, CInt(abonado("meses")))
            Dim a As AjustesF1 = ajustes(row, l)

            If a.CrearContador = 1 Then CrearContadorF1(cliente, l.NumSerieContador)
            Dim excede As String = ""
            If largo IsNot Nothing Then excede = If(largo(l.ActivaActual(1).ToString), l.ActivaActual(1).ToString, If(largo(l.ActivaAnterior(1).ToString), l.ActivaAnterior(1).ToString, ""))
            If excede <> "" Then
                MessageBox.Show("No se puede grabar la siguiente información" & Chr(13) & "Factura:" & Chr(13) & nombre & Chr(13) & "Activa: " & excede, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ElseIf compras IsNot Nothing Then
                compras(l, abonado, CInt(proveedor))
            End If
            If conPseudoFactura AndAlso excede = "" Then ActualizarCanonF1(l, cliente)

            Dim continuar As Boolean = codigo <> 10
            If excede = "" AndAlso Not (a.NoGrabarLectura = 1 AndAlso abonado("SinConsumo").ToString <> "E") Then
                Dim año, bim As Integer
                Dim conLectura As Boolean
                ComprobarLecturaF1(l, cliente, meses, a, codigo, texto, dtIncidencias, continuar, año, bim, conLectura)
                ComprobarFacturaF1(l, cliente, meses, tarifa, codigo, texto, dtIncidencias)
                If l.Ajuste <> 0 AndAlso a.SinAjustes <> 1 Then
                    If codigo = 0 Then codigo = 14
                    Dim filas() As DataRow = dtIncidencias.Select("Codigo=14")
                    If filas.Length > 0 Then texto &= CInt(Val(l.CodAjuste)) & "-" & filas(0)("Texto").ToString & "-(" & l.Ajuste & "). "
                End If
                Dim cmd As New SqlCommand("", db)
                cmd.Parameters.Add("@incidencia", SqlDbType.Int).Value = codigo
                cmd.Parameters.Add("@textoIncidencia", SqlDbType.NVarChar).Value = texto
                MarcarFacturaF1(l, "CodigoIncidencia=@incidencia, TextoIncidencia=@textoIncidencia", cmd, conPseudoFactura)
                If continuar AndAlso (l.ClaseFact = "N" OrElse (l.ClaseFact = "R" AndAlso a.RectificativaSinAbono = 1)) AndAlso l.ConLecturas Then
                    If GrabarLecturaF1(l, cliente, año, bim, conLectura, iniciales, row, conPseudoFactura) AndAlso conPseudoFactura Then GrabarLineasAdicionalesF1(l, cliente, año, bim)
                End If
            End If

            ControlClientesF1(row, l, cliente, codigo)
            MarcarFacturaF1(l, "Estado='Procesado'", Nothing, conPseudoFactura)
            ArchivarF1(xml, "FacturasXML", "Aceptados", nombre)
        Next
    End Sub

    ''' <summary>Runs "Update FacturasXML SET campos" on the invoice's key (cmd may carry the SET values).</summary>
    Private Sub MarcarFacturaF1(ByVal l As LecturaFicheroF1, ByVal campos As String, ByVal cmd As SqlCommand, ByVal conPseudoFactura As Boolean)
        If cmd Is Nothing Then cmd = New SqlCommand("", db)
        cmd.CommandText = "Update FacturasXML SET " & campos & " where Empresa=@empresa and NumFactura=@numFac and codEmisora=@codEmisora" & If(conPseudoFactura, " and PseudoFactura=@PseudoFactura", "")
        cmd.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
        cmd.Parameters.Add("@numFac", SqlDbType.NVarChar).Value = l.NumFactura
        cmd.Parameters.Add("@codEmisora", SqlDbType.NVarChar).Value = l.CodEmisora
        cmd.Parameters.Add("@PseudoFactura", SqlDbType.NVarChar).Value = l.PseudoFactura
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' The customer whose CUPS starts with the invoice's first 20 characters, as the gas screen
    ''' finds it: the Alta one with the lowest code, else any, the latest FechaBaja first; with its
    ''' billing period, months, SinConsumo and the fields of the purchase rows. Nothing when none.
    ''' </summary>
    Private Function AbonadoF1(ByVal cups As String) As DataRow
        Dim consulta As String = "select Abonados.CodAbonado,Abonados.PeriodoFacturacion,Periodos.meses,Abonados.SinConsumo,Abonados.NombreAbonado,Domicilios.NombreCalle,Abonados.NumDomicilio,Abonados.Ciudad,Ciudades.[texto-ciudad]," &
            "Abonados.cnae,Abonados.poliza,Abonados.CentroTransformacion,Abonados.Circuito,Abonados.Modo,Abonados.extnumerodomici1,Abonados.NCC_ACTI,Abonados.N_CC_REAC,Abonados.Cteacti,Abonados.MAXISN,Abonados.CTE_MAXI,Abonados.DistriPostal,Abonados.cups,Abonados.ampextension1" &
            " from ((Abonados left join Periodos on Abonados.empresa=Periodos.empresa and Abonados.PeriodoFacturacion=Periodos.Tipo) left join Domicilios on Abonados.empresa=Domicilios.empresa and Abonados.ciudad=Domicilios.Ciudad and Abonados.Domicilio=Domicilios.Codigo)" &
            " left join Ciudades on Abonados.empresa=Ciudades.empresa and Abonados.Ciudad=Ciudades.Codigo where Abonados.empresa=@Empresa and left(Abonados.cups, 20)=@Cups"
        For Each orden As String In {" and Abonados.CondAbo='Alta' order by Abonados.CodAbonado", " order by Abonados.FechaBaja desc"}
            Dim cmd As New SqlCommand(consulta & orden, db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            cmd.Parameters.Add("@Cups", SqlDbType.NVarChar).Value = Left(cups, 20)
            Dim dt As New DataTable
            Dim da As New SqlDataAdapter(cmd)
            da.Fill(dt)
            If dt.Rows.Count <> 0 Then Return dt.Rows(0)
        Next
        Return Nothing
    End Function

    ''' <summary>The distributor's supplier (Proveedor, 0 when empty); Nothing when EmpresasDistribuidoras has no row for it.</summary>
    Private Function ProveedorF1(ByVal codEmisora As String) As Object
        Dim cmd As New SqlCommand("SELECT proveedor FROM EmpresasDistribuidoras where empresa=@empresa and codigo=@codigo", db)
        cmd.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
        cmd.Parameters.Add("@codigo", SqlDbType.NVarChar).Value = codEmisora
        Dim dt As New DataTable
        Dim da As New SqlDataAdapter(cmd)
        da.Fill(dt)
        If dt.Rows.Count = 0 Then Return Nothing
        Return If(dt.Rows(0)("Proveedor").ToString <> "", dt.Rows(0)("Proveedor"), 0)
    End Function

    ''' <summary>Creates the customer's Contadores row (active meter, last 15 characters of the serial) when it has none.</summary>
    Private Sub CrearContadorF1(ByVal cliente As Integer, ByVal aparato As String)
        Dim cmd As New SqlCommand("Select * from Contadores where empresa=@Empresa and Abonado=@Abonado", db)
        cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
        cmd.Parameters.Add("@Abonado", SqlDbType.Int).Value = cliente
        Dim da As New SqlDataAdapter(cmd)
        Dim cb As New SqlCommandBuilder(da)
        Dim dt As New DataTable
        da.Fill(dt)
        If dt.Rows.Count <> 0 Then Exit Sub
        Dim nuevo As DataRow = dt.NewRow()
        nuevo("Empresa") = CodigoEmpresa
        nuevo("Abonado") = cliente
        nuevo("TipoAparato") = 1
        nuevo("ClaseAparato") = 1
        nuevo("Numero") = If(aparato.Length > 15, aparato.Substring(aparato.Length - 15, 15), aparato)
        dt.Rows.Add(nuevo)
        da.Update(dt)
    End Sub

    ''' <summary>
    ''' Gas canon: the canon concepts' amount per day (one more day for companies with ModoFact B
    ''' and FacturarDias 1, rounded to 6 decimals) is matched to a CanonFinca code, created as
    ''' max + 1 when missing, and set on the customer; with no canon the customer's canon is cleared.
    ''' </summary>
    Private Sub ActualizarCanonF1(ByVal l As LecturaFicheroF1, ByVal cliente As Integer)
        Dim cmd As SqlCommand
        If l.ImporteCanon = 0 Then
            cmd = New SqlCommand("update abonados set canon=null where empresa=@Empresa and codabonado=@Abonado", db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            cmd.Parameters.Add("@Abonado", SqlDbType.Int).Value = cliente
            cmd.ExecuteNonQuery()
            Exit Sub
        End If
        Dim dias As Long = DateDiff(DateInterval.Day, l.FechaDesdeCanon, l.FechaHastaCanon)
        cmd = New SqlCommand("Select isnull(ModoFact,'') as ModoFact,isnull(FacturarDias,0) as FacturarDias from Empresa where codigoempresa= @Empresa", db)
        cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
        Dim dtEmpresa As New DataTable
        Dim daEmpresa As New SqlDataAdapter(cmd)
        daEmpresa.Fill(dtEmpresa)
        If Trim(dtEmpresa.Rows(0)("ModoFact")) = "B" AndAlso dtEmpresa.Rows(0)("FacturarDias") = 1 Then dias += 1
        If dias = 0 Then dias = 1
        Dim importeDia As Double = Math.Round(l.ImporteCanon / dias, 6)

        cmd = New SqlCommand("Select Codigo from CanonFinca where Empresa= @Empresa and Importe=@Importe", db)
        cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
        cmd.Parameters.Add("@Importe", SqlDbType.Float).Value = importeDia
        Dim canon As Object = cmd.ExecuteScalar()
        If canon Is Nothing OrElse IsDBNull(canon) Then
            cmd = New SqlCommand("Select max(Codigo) as Codigo from CanonFinca where Empresa= @Empresa ", db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            Dim maximo As Object = cmd.ExecuteScalar()
            canon = If(IsDBNull(maximo), 0, CLng(maximo)) + 1
            cmd = New SqlCommand("insert into Canonfinca(Empresa,codigo,Descripcion,Importe,Periodo) values(@Empresa,@Canon,@Descripcion,@Importe,@Periodo)", db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            cmd.Parameters.Add("@Canon", SqlDbType.Int).Value = canon
            cmd.Parameters.Add("@Descripcion", SqlDbType.NVarChar).Value = "Alquiler instalacion común"
            cmd.Parameters.Add("@Importe", SqlDbType.Float).Value = importeDia
            cmd.Parameters.Add("@Periodo", SqlDbType.NVarChar).Value = "D"
            cmd.ExecuteNonQuery()
        End If
        cmd = New SqlCommand("update abonados set canon=@Canon where empresa=@Empresa and codabonado=@Abonado", db)
        cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
        cmd.Parameters.Add("@Abonado", SqlDbType.Int).Value = cliente
        cmd.Parameters.Add("@Canon", SqlDbType.Int).Value = canon
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Checks the reading against the customer's last one and gives the period to write: the one
    ''' after it (rolling into the next year after 6 for two-month or after 12 for monthly
    ''' billing). A start date more than a day away from the last reading is incident 5 (it stops
    ''' the reading unless NoCompararFecha is 1); exactly a day away moves the start to it when the
    ''' company's FacturarDias is 0. A previous reading other than the stored P1ActivaActual is
    ''' incident 5 too (waived by NoCompararLectura). With no reading yet, AltasDirectas gives
    ''' incident 12 and the period of the end date (conLectura: also stored as first reading);
    ''' without it, incident 4 stops the reading.
    ''' </summary>
    Private Sub ComprobarLecturaF1(ByVal l As LecturaFicheroF1, ByVal cliente As Integer, ByVal meses As Integer, ByVal a As AjustesF1,
                                   ByRef codigo As Integer, ByRef texto As String, ByVal dtIncidencias As DataTable, ByRef continuar As Boolean,
                                   ByRef año As Integer, ByRef bim As Integer, ByRef conLectura As Boolean)
        Dim cmd As New SqlCommand("select top 1 Lecturas.*,Empresa.FacturarDias from Lecturas left join Empresa on Lecturas.empresa=Empresa.codigoempresa where Lecturas.Empresa=@Empresa and CodAbonado=@Cliente order by AñoLectura desc, BimLectura desc", db)
        cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
        cmd.Parameters.Add("@Cliente", SqlDbType.Int).Value = cliente
        Dim ultima As New DataTable
        Dim da As New SqlDataAdapter(cmd)
        da.Fill(ultima)
        If ultima.Rows.Count = 0 Then
            If a.AltasDirectas = 1 Then
                AnotarIncidenciaF1(12, codigo, texto, dtIncidencias)
                año = l.FechaHasta.Year
                bim = If(meses = 1, l.FechaHasta.Month, (l.FechaHasta.Month + 1) \ 2)
                conLectura = True
            Else
                AnotarIncidenciaF1(4, codigo, texto, dtIncidencias)
                continuar = False
            End If
            Exit Sub
        End If
        Dim previa As DataRow = ultima.Rows(0)
        If Not IsDBNull(previa("FechaLectura")) Then
            Dim dias As Long = Math.Abs(DateDiff(DateInterval.Day, l.FechaDesde, CDate(previa("FechaLectura"))))
            If dias > 1 Then
                AnotarIncidenciaF1(5, codigo, texto, dtIncidencias)
                If a.NoCompararFecha <> 1 Then continuar = False
            ElseIf dias = 1 AndAlso previa("FacturarDias").ToString = "0" Then
                l.FechaDesde = CDate(previa("FechaLectura"))
            End If
        End If
        If l.ActivaAnterior(1) <> If(IsDBNull(previa("P1ActivaActual")), 0, CDbl(previa("P1ActivaActual"))) Then
            If codigo <> 5 Then AnotarIncidenciaF1(5, codigo, texto, dtIncidencias)
            If a.NoCompararLectura <> 1 Then continuar = False
        End If
        año = previa("AñoLectura")
        bim = previa("BimLectura") + 1
        If (meses = 2 AndAlso bim > 6) OrElse (meses = 1 AndAlso bim > 12) Then
            año += 1
            bim = 1
        End If
    End Sub

    ''' <summary>
    ''' Incident 7 when both IVA rates are zero; 8 when the first meter is an active or combined one
    ''' (CA, CC) whose serial differs, leading zeros aside, from the customer's meter in
    ''' Contadores; 11 for a two-month customer of a company with ClientesBIMLecturaMES 1 when the
    ''' invoice spans under 45 days; 13 when the customer's tariff for the invoice's period is not the invoice's.
    ''' </summary>
    Private Sub ComprobarFacturaF1(ByVal l As LecturaFicheroF1, ByVal cliente As Integer, ByVal meses As Integer, ByVal tarifa As Func(Of Integer, Date, String),
                                   ByRef codigo As Integer, ByRef texto As String, ByVal dtIncidencias As DataTable)
        If l.Iva = 0 AndAlso l.Iva2 = 0 Then AnotarIncidenciaF1(7, codigo, texto, dtIncidencias)
        If l.TipoAparato = "CA" OrElse l.TipoAparato = "CC" Then
            Dim cmd As New SqlCommand("Select numero from contadores where empresa=@Empresa and TipoAparato=1 and ClaseAparato=1 and Abonado=@Abonado", db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            cmd.Parameters.Add("@Abonado", SqlDbType.Int).Value = cliente
            Dim numero As Object = cmd.ExecuteScalar()
            If numero IsNot Nothing AndAlso Not IsDBNull(numero) AndAlso numero.ToString.TrimStart("0"c) <> l.NumSerieAparato.TrimStart("0"c) Then
                AnotarIncidenciaF1(8, codigo, texto, dtIncidencias)
            End If
        End If
        If meses = 2 Then
            Dim cmd As New SqlCommand("SELECT ClientesBIMLecturaMES FROM empresa where codigoempresa = @Empresa", db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            Dim bimMes As Object = cmd.ExecuteScalar()
            If bimMes IsNot Nothing AndAlso Not IsDBNull(bimMes) AndAlso bimMes = 1 AndAlso Math.Abs(DateDiff(DateInterval.Day, l.FechaDesde, l.FechaHasta)) < 45 Then
                AnotarIncidenciaF1(11, codigo, texto, dtIncidencias)
            End If
        End If
        If tarifa(cliente, If(l.ConLecturas, l.FechaDesde, l.FechaFactura)) <> l.Tarifa Then AnotarIncidenciaF1(13, codigo, texto, dtIncidencias)
    End Sub

    ''' <summary>
    ''' Writes the reading for the given period. An existing row for that period is replaced only
    ''' if the user agrees, as in the gas screen. The first reading of a customer is also handed to
    ''' iniciales before it is stored. On the gas screen the reading also carries the first
    ''' meter's conversion factor, kWh and flow, and the additional consumption plus the
    ''' adjustment as an extra (K, +, labelled with the second meter's serial). True when written.
    ''' </summary>
    Private Function GrabarLecturaF1(ByVal l As LecturaFicheroF1, ByVal cliente As Integer, ByVal año As Integer, ByVal bim As Integer,
                                ByVal conLectura As Boolean, ByVal iniciales As Action(Of DataTable, DataRow), ByVal fila As DataRow, ByVal gas As Boolean) As Boolean
        Dim sel As New SqlCommand("Select * from Lecturas where Empresa=@Empresa and AñoLectura=@Año and BimLectura=@Bim and CodAbonado=@Cliente", db)
        sel.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
        sel.Parameters.Add("@Año", SqlDbType.Int).Value = año
        sel.Parameters.Add("@Bim", SqlDbType.Int).Value = bim
        sel.Parameters.Add("@Cliente", SqlDbType.Int).Value = cliente
        Dim daLectura As New SqlDataAdapter(sel)
        Dim cb As New SqlCommandBuilder(daLectura)
        Dim dtLectura As New DataTable
        daLectura.Fill(dtLectura)
        If dtLectura.Rows.Count <> 0 Then
            If MsgBox("Ya existe lectura en el Cliente " & cliente & " ¿Desea sobreescribirla?", MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Return False
            dtLectura.Rows(0).Delete()
            daLectura.Update(dtLectura)
            dtLectura.AcceptChanges()
        End If
        Dim nueva As DataRow = dtLectura.NewRow
        nueva("Empresa") = CodigoEmpresa
        nueva("CodAbonado") = cliente
        nueva("AñoLectura") = año
        nueva("BimLectura") = bim
        nueva("FechaLecturaAnt") = l.FechaDesde
        nueva("FechaLectura") = l.FechaHasta
        For p As Integer = 1 To 6
            nueva("P" & p & "ActivaAnterior") = l.ActivaAnterior(p)
            nueva("P" & p & "ActivaActual") = l.ActivaActual(p)
            nueva("P" & p & "ActivaConsumo") = l.ActivaConsumo(p)
            nueva("P" & p & "ReactivaAnterior") = l.ReactivaAnterior(p)
            nueva("P" & p & "ReactivaActual") = l.ReactivaActual(p)
            nueva("P" & p & "ReactivaConsumo") = l.ReactivaConsumo(p)
            nueva("P" & p & "SalidaAnterior") = l.SalidaAnterior(p)
            nueva("P" & p & "SalidaActual") = l.SalidaActual(p)
            nueva("P" & p & "SalidaConsumo") = l.SalidaConsumo(p)
            nueva("P" & p & "Maximetro") = l.Maximetro(p)
        Next
        If SeñalF1(l) <> "" Then nueva("Señal") = SeñalF1(l)
        If gas Then
            nueva("P1Activa") = l.ConsumoAdicional + l.Ajuste
            nueva("FactorConversionAdicional") = l.FactorConversionAdicional
            nueva("ConsumokWhAdicional") = l.KwhAdicional
            nueva("CaudalConsumido") = l.CaudalConsumido
            nueva("FactorConversion") = l.FactorConversion
            nueva("ConsumokWh") = l.ConsumoKwh
            If l.ConsumoAdicional + l.Ajuste <> 0 Then
                If l.SegundoAparato <> "" Then nueva("Texto") = "Segundo Aparato " & l.SegundoAparato.TrimStart("0"c)
                nueva("Signo") = "+"
                nueva("TipoExtra") = "K"
            End If
        End If
        dtLectura.Rows.Add(nueva)
        If conLectura Then iniciales(dtLectura, fila)
        daLectura.Update(dtLectura)
        Return True
    End Function

    ''' <summary>
    ''' Gas: each concept other than those carried elsewhere (0003, 0014, 0016, 0017, the canon
    ''' 1911/1912/1928/1936, 0007, 0008, 0000) with a non-zero amount becomes a
    ''' FacturasMLLineasAdicionales line of the reading's year and period, numbered after the
    ''' highest line there, with its description, its units rounded (1 when 0) and its amount.
    ''' </summary>
    Private Sub GrabarLineasAdicionalesF1(ByVal l As LecturaFicheroF1, ByVal cliente As Integer, ByVal año As Integer, ByVal bim As Integer)
        Dim cmd As New SqlCommand("Select * from FacturasMLLineasAdicionales where empresa=@Empresa and Cliente=@Cliente and AñoAFacturar=@Año and MesAFacturar=@Mes order by Linea", db)
        cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
        cmd.Parameters.Add("@Cliente", SqlDbType.Int).Value = cliente
        cmd.Parameters.Add("@Año", SqlDbType.Int).Value = año
        cmd.Parameters.Add("@Mes", SqlDbType.Int).Value = bim
        Dim da As New SqlDataAdapter(cmd)
        Dim cb As New SqlCommandBuilder(da)
        Dim dt As New DataTable
        da.Fill(dt)
        Dim linea As Long = If(dt.Rows.Count = 0, 1, CLng(dt.Rows(dt.Rows.Count - 1)("Linea")) + 1)
        For Each c As ConceptoF1 In l.Conceptos
            If {"0003", "0014", "0017", "0016", "1911", "1912", "1928", "1936", "0007", "0008", "0000"}.Contains(c.Codigo) OrElse c.Importe = 0 Then Continue For
            Dim nueva As DataRow = dt.NewRow
            nueva("Empresa") = CodigoEmpresa
            nueva("Cliente") = cliente
            nueva("AñoAfacturar") = año
            nueva("MesAFacturar") = bim
            nueva("linea") = linea
            linea += 1
            nueva("Descripcion") = c.Descripcion
            nueva("Cantidad") = If(Datos.RoundSys(c.Unidades, 0) = 0, 1, Datos.RoundSys(c.Unidades, 0))
            nueva("PrecioUnitario") = c.Importe
            nueva("Importe") = c.Importe
            dt.Rows.Add(nueva)
        Next
        da.Update(dt)
    End Sub

    ''' <summary>The gas reading type as a signal: tipolec 0 is E (estimated), 2 is C; otherwise none.</summary>
    Private Function SeñalF1(ByVal l As LecturaFicheroF1) As String
        Select Case l.TipoLectura
            Case "0" : Return "E"
            Case "2" : Return "C"
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' One ControlClientesDFacturas row per CUPS, import date, file name (up to 200 characters),
    ''' invoice and pseudo-invoice; an A invoice with a non-negative total is stored negative.
    ''' </summary>
    Private Sub ControlClientesF1(ByVal row As DataRow, ByVal l As LecturaFicheroF1, ByVal cliente As Integer, ByVal codigo As Integer)
        Dim nombre As String = row("Nombre Fichero").ToString
        If nombre.Length >= 200 Then nombre = nombre.Substring(0, 200)
        Dim cmd As New SqlCommand("select * from ControlClientesDFacturas where empresa=@empresa and CUPS=@cups and FechaImportacion=@fechaImportacion and NombreFichero=@nombreFichero and NumFactura=@NumFactura and PseudoFactura=@Pseudofactura", db)
        cmd.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
        cmd.Parameters.Add("@cups", SqlDbType.NVarChar).Value = row("CUPS").ToString
        cmd.Parameters.Add("@fechaImportacion", SqlDbType.DateTime).Value = row("Fecha Importacion")
        cmd.Parameters.Add("@nombreFichero", SqlDbType.NVarChar).Value = nombre
        cmd.Parameters.Add("@NumFactura", SqlDbType.NVarChar).Value = l.NumFactura
        cmd.Parameters.Add("@Pseudofactura", SqlDbType.NVarChar).Value = l.PseudoFactura
        Dim da As New SqlDataAdapter(cmd)
        Dim cb As New SqlCommandBuilder(da)
        Dim dt As New DataTable
        da.Fill(dt)
        If dt.Rows.Count <> 0 Then Exit Sub
        Dim signo As Integer = If(l.ClaseFact = "A" AndAlso l.ImporteTotal >= 0, -1, 1)
        Dim nuevo As DataRow = dt.NewRow
        nuevo("Empresa") = CodigoEmpresa
        nuevo("CUPS") = row("CUPS")
        nuevo("FechaImportacion") = row("Fecha Importacion")
        nuevo("NombreFichero") = nombre
        nuevo("cliente") = cliente
        nuevo("PSeudoFactura") = l.PseudoFactura
        If l.ConLecturas Then
            nuevo("FechaLectura") = l.FechaHasta
            nuevo("FechaLecturaAnt") = l.FechaDesde
        End If
        nuevo("FechaFactura") = l.FechaFactura
        nuevo("NumFactura") = l.NumFactura
        nuevo("Importe") = signo * l.ImporteTotal
        nuevo("TipoFactura") = l.TipoFactura
        nuevo("TipoFichero") = l.TipoFichero
        nuevo("Distribuidora") = l.CodEmisora
        nuevo("Comercializadora") = l.CodDestino
        nuevo("Incidencia") = codigo
        nuevo("Cerrado") = "N"
        nuevo("P1AnteriorActiva") = l.ActivaAnterior(1)
        nuevo("P1ActualActiva") = l.ActivaActual(1)
        nuevo("P1ConsumoActiva") = signo * l.ActivaConsumo(1)
        If SeñalF1(l) <> "" Then nuevo("Señal") = SeñalF1(l)
        dt.Rows.Add(nuevo)
        da.Update(dt)
    End Sub

    ''' <summary>
    ''' An invoice without meters: a FacturasVariosXML header (once per customer, number and
    ''' date) and one FacturasVariosLineasXML line per concept other than 0007, 0008 and 0000,
    ''' numbered from 1, with its units rounded, its rate and, for a non-zero rate, its total.
    ''' </summary>
    Private Sub GrabarFacturaVariosF1(ByVal l As LecturaFicheroF1, ByVal cliente As Integer)
        Dim cmd As New SqlCommand("Select * from FacturasVariosXML where empresa=@Empresa and Cliente=@Cliente and NumFactu=@numFactu and Fecha=@fecha", db)
        cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
        cmd.Parameters.Add("@Cliente", SqlDbType.Int).Value = cliente
        cmd.Parameters.Add("@numFactu", SqlDbType.NVarChar).Value = l.NumFactura
        cmd.Parameters.Add("@fecha", SqlDbType.DateTime).Value = l.FechaFactura
        Dim da As New SqlDataAdapter(cmd)
        Dim cb As New SqlCommandBuilder(da)
        Dim dt As New DataTable
        da.Fill(dt)
        If dt.Rows.Count <> 0 Then Exit Sub
        Dim cabecera As DataRow = dt.NewRow
        cabecera("Empresa") = CodigoEmpresa
        cabecera("Cliente") = cliente
        cabecera("NumFactu") = l.NumFactura
        cabecera("Fecha") = l.FechaFactura
        cabecera("Distribuidora") = l.CodEmisora
        cabecera("Base") = l.BaseImponible
        cabecera("Iva") = l.Iva
        cabecera("Total") = l.ImporteTotal
        cabecera("Remesa") = l.Remesa
        cabecera("codigoSolicitud") = ""
        dt.Rows.Add(cabecera)
        da.Update(dt)

        Dim daLineas As New SqlDataAdapter(New SqlCommand("Select * from FacturasVariosLineasXML where empresa=0", db))
        Dim cbLineas As New SqlCommandBuilder(daLineas)
        Dim dtLineas As New DataTable
        daLineas.Fill(dtLineas)
        Dim linea As Integer = 1
        For Each c As ConceptoF1 In l.Conceptos
            If c.Codigo = "0007" OrElse c.Codigo = "0008" OrElse c.Codigo = "0000" Then Continue For
            Dim nueva As DataRow = dtLineas.NewRow
            nueva("Empresa") = CodigoEmpresa
            nueva("Cliente") = cliente
            nueva("NumFactu") = l.NumFactura
            nueva("Fecha") = l.FechaFactura
            nueva("Distribuidora") = l.CodEmisora
            nueva("linea") = linea
            linea += 1
            nueva("Concepto") = c.Codigo
            nueva("Descripcion") = c.Descripcion
            nueva("Cantidad") = Datos.RoundSys(c.Unidades, 0)
            nueva("Importe") = c.Importe
            nueva("iva") = CInt(c.Porcentaje)
            If CInt(c.Porcentaje) <> 0 Then nueva("total") = c.Importe + Datos.RoundSys(c.Importe * CInt(c.Porcentaje) / 100, 2)
            dtLineas.Rows.Add(nueva)
        Next
        daLineas.Update(dtLineas)
    End Sub

    ''' <summary>Keeps the first incident code and appends every incident's text.</summary>
    Private Sub AnotarIncidenciaF1(ByVal nueva As Integer, ByRef codigo As Integer, ByRef texto As String, ByVal dtIncidencias As DataTable)
        If codigo = 0 Then codigo = nueva
        Dim filas() As DataRow = dtIncidencias.Select("Codigo=" & nueva)
        If filas.Length > 0 Then texto &= filas(0)("Texto").ToString & ". "
    End Sub

    ''' <summary>Saves the file under base\year-month\year-month-day\carpeta (base FacturasXML or FacturasVariosXML).</summary>
    Private Sub ArchivarF1(ByVal xml As String, ByVal base As String, ByVal carpeta As String, ByVal nombre As String)
        Dim ruta As String = AppPath(True) & base & "\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\" & carpeta
        If Not Directory.Exists(ruta) Then Directory.CreateDirectory(ruta)
        Dim doc As New XmlDocument
        doc.XmlResolver = Nothing
        doc.LoadXml(xml)
        doc.Save(ruta & "\" & nombre)
    End Sub

    Private Function TextoF1(ByVal nodo As XmlNode, ByVal ruta As String) As String
        Dim n As XmlNode = nodo.SelectSingleNode(ruta)
        Return If(n Is Nothing, "", n.InnerText.Trim())
    End Function

    Private Function NumeroF1(ByVal texto As String) As Double
        Dim valor As Double
        Double.TryParse(texto, NumberStyles.Float, CultureInfo.InvariantCulture, valor)
        Return valor
    End Function

    Private Function FechaF1(ByVal texto As String) As Date
        Dim valor As Date
        Date.TryParse(texto, CultureInfo.InvariantCulture, DateTimeStyles.None, valor)
        Return valor.Date
    End Function

End Module
