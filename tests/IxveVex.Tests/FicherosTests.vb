Imports System.IO
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Xml

''' <summary>
''' Files 003 writes: the CSV of the export screens, the signed F1 of option 110 and the Facturae invoice body.
''' </summary>
Public Class FicherosTests

    <Fact>
    Public Sub ElCsvEntrecomillaLosCamposYDoblaLasComillas()
        Dim tabla As New DataTable
        tabla.Columns.Add("Nombre")
        tabla.Columns.Add("Nota")
        tabla.Rows.Add("Pérez, Juan", "dijo ""hola""")
        Dim w As New StringWriter
        Global.IxveVex.Datos.Rfc4180WriterCV.WriteDataTable(tabla, w, True)
        Dim lineas() As String = w.ToString().Split(New String() {vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        Assert.Equal("""Nombre"";""Nota""", lineas(0))
        Assert.Equal("""Pérez, Juan"";""dijo """"hola""""""", lineas(1))
    End Sub

    ''' <summary>
    ''' Option 110: FirmarF1 finds the certificate in the user's store by its subject and leaves the
    ''' file signed in place (enveloped signature, valid against the certificate).
    ''' </summary>
    <Fact>
    Public Sub FirmarF1FirmaElFicheroConElCertificadoDelAlmacen()
        Dim cert As New X509Certificate2(Convert.FromBase64String(P12Prueba), "prueba", X509KeyStorageFlags.Exportable Or X509KeyStorageFlags.PersistKeySet)
        Dim desinstalar As Action = InstalarCertificado(cert)
        Dim carpeta As String = Path.Combine(Path.GetTempPath(), "F1Firma" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(carpeta)
        Dim ruta As String = Path.Combine(carpeta, "F1_0021_0999_prueba.xml")
        File.WriteAllText(ruta, "<MensajeFacturacion xmlns=""http://localhost/elegibilidad""><Cabecera><CodigoREEEmpresaEmisora>0021</CodigoREEEmpresaEmisora></Cabecera></MensajeFacturacion>")
        Try
            Global.IxveVex.Datos.FirmarF1(ruta, "PruebaFirmaF1")
            Dim doc As New XmlDocument With {.PreserveWhitespace = True}
            doc.Load(ruta)
            Dim firmas As XmlNodeList = doc.GetElementsByTagName("Signature", "http://www.w3.org/2000/09/xmldsig#")
            Assert.Equal(1, firmas.Count)
            ' SignedXml lives in System.Security, which this test project does not reference: it is
            ' reached late-bound.
            Dim comprobacion As Object = Activator.CreateInstance(Type.GetType("System.Security.Cryptography.Xml.SignedXml, System.Security, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", True), doc)
            comprobacion.LoadXml(CType(firmas(0), XmlElement))
            Assert.True(comprobacion.CheckSignature(cert, True))
        Finally
            desinstalar()
            Directory.Delete(carpeta, True)
        End Try
    End Sub

    ''' <summary>
    ''' What importing the .p12 into the personal store and trusting it does for a user, under
    ''' Mono: the certificate goes into the store, its key into the key container Mono reads it
    ''' back from (named after the SHA-256 hash of the certificate's signed part), and the
    ''' certificate into Mono's trust folder under OpenSSL's old subject hash. Returns the undo.
    ''' </summary>
    Private Shared Function InstalarCertificado(cert As X509Certificate2) As Action
        Dim almacen As New X509Store(StoreName.My, StoreLocation.CurrentUser)
        almacen.Open(OpenFlags.ReadWrite)
        almacen.Add(cert)
        almacen.Close()
        Dim der() As Byte = cert.RawData
        Dim i As Integer = 1
        SaltarLongitud(der, i)
        Dim inicio As Integer = i
        i += 1
        Dim longitud As Integer = SaltarLongitud(der, i)
        Dim firmada(i + longitud - inicio - 1) As Byte
        Array.Copy(der, inicio, firmada, 0, firmada.Length)
        Dim contenedor As New CspParameters With {.KeyContainerName = BitConverter.ToString(SHA256.Create().ComputeHash(firmada)).Replace("-", "")}
        Dim clave As New RSACryptoServiceProvider(contenedor)
        clave.ImportParameters(CType(cert.PrivateKey, RSA).ExportParameters(True))
        clave.PersistKeyInCsp = True ' after the import, or Mono keeps a freshly made key
        Dim confianza As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), ".mono", "new-certs", "Trust")
        Directory.CreateDirectory(confianza)
        Dim ancla As String = Path.Combine(confianza, BitConverter.ToUInt32(MD5.Create().ComputeHash(cert.SubjectName.RawData), 0).ToString("x8") & ".0")
        File.WriteAllText(ancla, "-----BEGIN CERTIFICATE-----" & vbLf & Convert.ToBase64String(der, Base64FormattingOptions.InsertLineBreaks) & vbLf & "-----END CERTIFICATE-----" & vbLf)
        Return Sub()
                   almacen.Open(OpenFlags.ReadWrite)
                   almacen.Remove(cert)
                   almacen.Close()
                   clave.PersistKeyInCsp = False
                   clave.Clear()
                   File.Delete(ancla)
               End Sub
    End Function

    ''' <summary>Reads a DER length at i, leaves i after it and returns the length.</summary>
    Private Shared Function SaltarLongitud(der() As Byte, ByRef i As Integer) As Integer
        Dim b As Integer = der(i)
        i += 1
        If b < &H80 Then Return b
        Dim n As Integer = b And &H7F
        Dim valor As Integer = 0
        For k As Integer = 1 To n
            valor = (valor << 8) Or der(i)
            i += 1
        Next
        Return valor
    End Function

    ''' <summary>Self-signed test certificate, subject CN=PruebaFirmaF1, password "prueba".</summary>
    Private Const P12Prueba As String =
        "MIIGCQIBAzCCBc8GCSqGSIb3DQEHAaCCBcAEggW8MIIFuDCCArcGCSqGSIb3DQEHBqCCAqgwggKkAgEAMIICnQYJKoZIhvcNAQcB" &
        "MBwGCiqGSIb3DQEMAQYwDgQI3twor3V1bXMCAggAgIICcByOu3YmWskYTsVw0yDT7gMzTecCblCERbWLpXNCY4mPtR40X5tQH4HQ" &
        "cMcOc3OzvbTfwrAXjvKfFYyT5FHquXXUj1pJL8fSW6ZhPc6M5CvXUJIvYgWZxOKWH/nKi3hp19l7oFH/Ht6IDtBAkj41kFCLpu0W" &
        "W751ZEG//xKasAlNnV94dtPQ8tIaL8bu5NuA+UWNuVfzTfb6HDutTRM0vj8A8H6ZBdVunDJTtNs/GtdN3vyrRvyvUd4xD9zQq8Gi" &
        "+szNMS04RVYMtr24muPt13pCGZiPkCCGvIjul4MKgKhWymakx6cgSe2kIRF8fm7Wu9jAUIsCsn3G77CJqJOzhWABVHcNHOnYfUIt" &
        "hs2pUZLd9M9WRyBeR+OrZI1QGISK+X8gSfX5YG30E7ebX5BbTx+diwr+MBfwGrt43O6+M4xXM1YKKGCXM0+I6ieSTT6OYrqfmUqK" &
        "EBecDueGxpPSP8UJC7T04cQImiKUTqGPVAxYHYUMhs4fWqdRClv5dhPHWxCE0PLMm6m/Mb+BtJxSuXOdtYJV0x2fBUasIFRbt3FW" &
        "rWaQDsqoadW47B2wgLZ2BZRGPSzdZMkgWsvIoh1fFXiy0ff/qGKgI0BwbitiDAt7tscL1HD5/+EQE5Ra8zlaw053HSPpMiwr8KlA" &
        "2b8evc/rfno7VH7e7W+m2oksZ5KK66jLqWZinRLFF9x3ty/AqmNVX4WNtF54Q810xoCeZtapq6HI/B2m7L3tsQftr7CKbaX2zfmV" &
        "qUhH1z66dn0snvroZwvizXHnMYN6Zeq0/Zk0GzyfcSyU5cPeAde9DzmQHC3H1lzFreWkXvaTx7X/NzCCAvkGCSqGSIb3DQEHAaCC" &
        "AuoEggLmMIIC4jCCAt4GCyqGSIb3DQEMCgECoIICpjCCAqIwHAYKKoZIhvcNAQwBAzAOBAjiFrQJsD6YFQICCAAEggKAiJ0qVzx9" &
        "DIa2De1GTRx+INhVyMevSRZvinlrcLzJfenKL/3SehWBNF9mK9JbQ6BF/D7BGFXGUvDKPpRuxPfhLs4lgybLxb63hn+5IwRKd+6L" &
        "2radSBikjddqxOrrd7OLKrFrlnAoSue2+m87SxxP8FOCysw8QNmHgTV5NZKzw94rXGdL0PkkMOEu+pSKD8pR2Vlr3O35+yeqLojj" &
        "yxwr/Vb1BqJWFPD+rZFPhMbkJ7xbUETObyHc4zT48hH0NAk85/ewI/2e7KU6RP0y97yETtboU0CiC1IpM1bxEKDaEbOhH7Ozq3q1" &
        "3LGZ030W3nfnYJ2McaHrvnEWX7by47i3NRrk1lKy6/1Kwi497NjGTfsFXD0O2gcwJMAYC88cP4fLMnV2FId9afPfledlEzS2LDwH" &
        "43mz8UW8YZ55Gerhgq9nf2t7kD0XX6i5yD4HV9dr3xZnwfy7iLM3qLVEc7Hs7DuPjNJVSNZOOeamJjEiNLpPQQ8E6MAFN38yFBbP" &
        "wNJFtEn/7mb8daeyQNErZ+vVsdiKEgpFBd3KcJabtvDYTGPDXUj/9y+jcBGEbhF7JPdIuiKIap0B7xISS+dprCwEpuvC7Y3KFxOC" &
        "p2yqtZdHE+jWfYhHPQ3jsSoonKl7qiR7VD8p1yKITvGRNqsiQnJJpSdQdwau5XnV6571xjAZCtlUwZoRq9S1RH2Z9leKExQtRpVg" &
        "j8L1qoVuVCAAN7h4ITCIekFh63D8pAkcYYXoz3k4W6gU7/jvEPucdwXGQ0R+Qho05VHgYLfYSFie0SFP9+aBjFNoDt5u1UQBNnCX" &
        "zOsb8n8PHDowja+nXZHaktEQQH2dnE90du6DSIrtKboFMjElMCMGCSqGSIb3DQEJFTEWBBRi4y78GxDLY8jYdiCKwKUV3goW6jAx" &
        "MCEwCQYFKw4DAhoFAAQUzjGDIUFqVi4rFg11Lbg3O6/hZNoECFGbrXO5Eux/AgIIAA=="

    ''' <summary>
    ''' Option 110: a file that cannot be signed once it was moved aside (here it is not whole XML) is
    ''' put back where it was, unchanged, and the error is shown.
    ''' </summary>
    <Fact>
    Public Sub FirmarF1DejaEnSuSitioElFicheroQueNoPuedeFirmar()
        Dim cert As New X509Certificate2(Convert.FromBase64String(P12Prueba), "prueba", X509KeyStorageFlags.Exportable Or X509KeyStorageFlags.PersistKeySet)
        Dim desinstalar As Action = InstalarCertificado(cert)
        Dim carpeta As String = Path.Combine(Path.GetTempPath(), "F1Firma" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(carpeta)
        Dim ruta As String = Path.Combine(carpeta, "F1_0021_0999_cortado.xml")
        Dim contenido As String = "<MensajeFacturacion xmlns=""http://localhost/elegibilidad""><Cabecera>"
        File.WriteAllText(ruta, contenido)
        Try
            Dim textos = Mensajes(Sub() Global.IxveVex.Datos.FirmarF1(ruta, "PruebaFirmaF1"))
            Assert.True(File.Exists(ruta))
            Assert.Equal(contenido, File.ReadAllText(ruta))
            Assert.Single(textos)
        Finally
            desinstalar()
            Directory.Delete(carpeta, True)
        End Try
    End Sub

    ''' <summary>
    ''' The Facturae invoice body (FacturaE.CrearCuerpoFacturas) for a mainland invoice with two VAT
    ''' rates and no special tax: each line is its own InvoiceLine under Items, and both the invoice
    ''' taxes and the line taxes are declared as VAT (01).
    ''' </summary>
    <Fact>
    Public Sub FacturaECierraCadaLineaYDeclaraIvaConDosTipos()
        Dim fact As New DataTable
        For Each c In {"Fecha", "FechaLecturaAnt", "FechaLectura"}
            fact.Columns.Add(c, GetType(Date))
        Next
        For Each c In {"TotalImpuesto", "Impuesto", "Coeficiente", "talqreac", "Iva", "Iva1", "Iva2", "ImporteIva", "Cuota1", "Cuota2", "BaseImponible", "Base1", "Base2"}
            fact.Columns.Add(c, GetType(Double))
        Next
        For Each c In {"texto-ciudad", "NumFactura", "IdContrato", "CUPS"}
            fact.Columns.Add(c)
        Next
        Dim f = fact.NewRow()
        f("Fecha") = #3/5/2024#
        f("FechaLecturaAnt") = #2/1/2024#
        f("FechaLectura") = #3/1/2024#
        f("Iva") = 10 : f("Iva1") = 10 : f("Iva2") = 21
        f("BaseImponible") = 110 : f("Base1") = 100 : f("Base2") = 10
        f("Cuota1") = 10 : f("Cuota2") = 2 : f("ImporteIva") = 12
        f("texto-ciudad") = "MADRID" : f("NumFactura") = "1234" : f("CUPS") = "ES0021000000000001AA"
        fact.Rows.Add(f)
        Dim abonados As New DataTable
        For Each c In {"Corte", "CodAbonado", "Referenciaext2", "FormaPagoFacturaE"}
            abonados.Columns.Add(c)
        Next
        abonados.Rows.Add("E", "57", DBNull.Value, DBNull.Value)
        Dim lineas As New DataTable
        lineas.Columns.Add("Concepto")
        lineas.Columns.Add("Unidad")
        For Each c In {"Cantidad", "Precio", "Total", "DtoText", "DtoImp", "ImporteBruto", "Iva"}
            lineas.Columns.Add(c, If(c = "DtoText", GetType(String), GetType(Double)))
        Next
        lineas.Rows.Add("Energia", "kWh", 1000, 0.1, 100, DBNull.Value, DBNull.Value, 100, 10)
        lineas.Rows.Add("Alquiler", "", 1, 10, 10, DBNull.Value, DBNull.Value, 10, 21)

        Dim tipo = GetType(Global.IxveVex.FacturaE)
        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Dim factura = System.Runtime.Serialization.FormatterServices.GetUninitializedObject(tipo)
        tipo.GetField("dtFact", flags).SetValue(factura, fact)
        tipo.GetField("dtAbonados", flags).SetValue(factura, abonados)
        tipo.GetField("dtLineas", flags).SetValue(factura, lineas)
        tipo.GetField("NumFactura", flags).SetValue(factura, "1234")
        tipo.GetField("Importe", flags).SetValue(factura, 122.0)
        Dim sw As New StringWriter
        Dim xw As New XmlTextWriter(sw)
        xw.WriteStartDocument()
        xw.WriteStartElement("Invoices")
        ' Without a database the additional data after the lines fails and shows its messages.
        Mensajes(Sub() tipo.GetMethod("CrearCuerpoFacturas", flags).Invoke(factura, {xw}))
        xw.WriteEndDocument()
        xw.Flush()

        Dim doc As New XmlDocument
        doc.LoadXml(sw.ToString())
        Dim lineasXml = doc.SelectNodes("/Invoices/Invoice/Items/InvoiceLine")
        Assert.Equal(2, lineasXml.Count)
        For Each l As XmlNode In lineasXml
            Assert.Equal(1, l.SelectNodes("TaxesOutputs/Tax").Count)
            Assert.Equal(1, l.SelectNodes("LineItemPeriod").Count)
            Assert.Equal("01", l.SelectSingleNode("TaxesOutputs/Tax/TaxTypeCode").InnerText)
        Next
        Assert.Equal({"01", "01"}, doc.SelectNodes("/Invoices/Invoice/TaxesOutputs/Tax/TaxTypeCode").Cast(Of XmlNode).Select(Function(n) n.InnerText).ToArray())
    End Sub

End Class
