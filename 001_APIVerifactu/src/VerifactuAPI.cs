/*
 * Sends Verifactu invoice registrations and queries to the AEAT SOAP service in two ways. In the
 * first, the object overloads of PeticionAEAT and PeticionAEATConsulta serialize the request. The
 * string overloads then wrap it in a SOAP envelope by literal text replacement, post it with a
 * client certificate fetched from Azure Key Vault and strip the reply's envelope text, and the
 * object overloads deserialize what remains. In the second, the ...Cliente methods hand the object
 * to the generated WCF client. All four object-level senders first rewrite the issuer identity
 * whenever TipoEntorno is not "PROD", and settings are read once in the constructor and shared by
 * every call.
 */
using System;
using System.IO;
using System.Net;
using System.Security.Cryptography.X509Certificates;
using System.ServiceModel;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using APIVerifactu.Verifactu;

namespace APIVerifactu
{
    public class VerifactuAPI
    {
        public ConfigAPI Config { get { return config; } }
        private ConfigAPI config;
        public VerifactuAPI(string entorno = "")
        {
            config = new ConfigAPI(entorno); ;
        }
        public Verifactu.RespuestaRegFactuSistemaFacturacionType PeticionAEAT(RegFactuSistemaFacturacion facAPresentar, string action = "RegistroAlta")
        {
            // The prefixes registered here must produce exactly the root start tag that the string
            // overload searches for. Because the writer targets a StringWriter, the declaration
            // reads encoding="utf-16" whatever Encoding is set to, and that is the exact text the
            // string overload swaps for the envelope opening.
            XmlSerializer ser = new XmlSerializer(typeof(RegFactuSistemaFacturacion));
            XmlSerializerNamespaces ns = new XmlSerializerNamespaces();
            ns.Add("xsd", "http://www.w3.org/2001/XMLSchema");
            ns.Add("xsi", "http://www.w3.org/2001/XMLSchema-instance");
            ns.Add("sum", "https://www2.agenciatributaria.gob.es/static_files/common/internet/dep/aplicaciones/es/aeat/tike/cont/ws/SuministroLR.xsd");
            ns.Add("sum1", "https://www2.agenciatributaria.gob.es/static_files/common/internet/dep/aplicaciones/es/aeat/tike/cont/ws/SuministroInformacion.xsd");
            if (config.TipoEntorno != "PROD")
            {
                // The request object is edited in place, so the caller's instance carries the
                // rewritten issuer after the call.
                facAPresentar = MockPeticionDebug(facAPresentar);
            }
            string facXml = "";
            using (StringWriter sww = new StringWriter())
            {
                XmlWriterSettings ss = new XmlWriterSettings() { Indent = true, Encoding = Encoding.UTF8 };
                using (XmlWriter writer = XmlWriter.Create(sww, ss))
                {
                    ser.Serialize(writer, facAPresentar, ns);
                    facXml = sww.ToString();
                }
            }
            // The string overload returns the reply with its envelope tags removed, which leaves
            // the response element as the document root.
            string facXmlReceived = PeticionAEAT(facXml, action);

            StringReader sr = new StringReader(facXmlReceived);
            // The root name and namespace are given explicitly because the generated type's name
            // ends in Type while the reply's element name does not.
            XmlSerializer ser2 = new XmlSerializer(typeof(RespuestaRegFactuSistemaFacturacionType), new XmlRootAttribute() { ElementName = "RespuestaRegFactuSistemaFacturacion", Namespace = "https://www2.agenciatributaria.gob.es/static_files/common/internet/dep/aplicaciones/es/aeat/tike/cont/ws/RespuestaSuministro.xsd" });
            return (RespuestaRegFactuSistemaFacturacionType)ser2.Deserialize(sr);
        }

        /// <summary>
        /// Follows the same flow as PeticionAEAT, for queries. The serialized root keeps its type
        /// name, and the string overload renames it and moves the sum and con namespace
        /// declarations onto the envelope.
        /// </summary>
        public Verifactu.RespuestaConsultaFactuSistemaFacturacionType PeticionAEATConsulta(ConsultaFactuSistemaFacturacionType datosConsulta, string action = "Consulta")
        {
            XmlSerializer ser = new XmlSerializer(typeof(ConsultaFactuSistemaFacturacionType));
            XmlSerializerNamespaces ns = new XmlSerializerNamespaces();
            ns.Add("sum", "https://www2.agenciatributaria.gob.es/static_files/common/internet/dep/aplicaciones/es/aeat/tike/cont/ws/SuministroInformacion.xsd");
            ns.Add("con", "https://www2.agenciatributaria.gob.es/static_files/common/internet/dep/aplicaciones/es/aeat/tike/cont/ws/ConsultaLR.xsd");

            if (config.TipoEntorno != "PROD")
            {
                // Unlike the registration path, this mock replaces the whole query header instead
                // of editing fields in it.
                datosConsulta = MockPeticionDebugConsulta(datosConsulta);
            }
            string facXml = "";
            using (StringWriter sww = new StringWriter())
            {
                XmlWriterSettings ss = new XmlWriterSettings() { Indent = true, Encoding = Encoding.UTF8 };
                using (XmlWriter writer = XmlWriter.Create(sww, ss))
                {
                    ser.Serialize(writer, datosConsulta, ns);
                    facXml = sww.ToString();
                }
            }
            string facXmlReceived = PeticionAEATConsulta(facXml, action);

            StringReader sr = new StringReader(facXmlReceived);
            XmlSerializer ser2 = new XmlSerializer(typeof(RespuestaConsultaFactuSistemaFacturacionType), new XmlRootAttribute() { ElementName = "RespuestaConsultaFactuSistemaFacturacion", Namespace = "https://www2.agenciatributaria.gob.es/static_files/common/internet/dep/aplicaciones/es/aeat/tike/cont/ws/RespuestaConsultaLR.xsd" });
            return (RespuestaConsultaFactuSistemaFacturacionType)ser2.Deserialize(sr);
        }

        public Verifactu.RespuestaRegFactuSistemaFacturacionType PeticionAEATCliente(RegFactuSistemaFacturacion facAPresentar, string action = "RegistroAlta")
        {
            // Here WCF builds the envelope and parses the reply, so none of the text replacement
            // done by the string senders applies.
            sfPortTypeVerifactuClient cliente = CrearClienteVerifactu();

            if (config.TipoEntorno != "PROD")
            {
                facAPresentar = MockPeticionDebug(facAPresentar);
            }
            return cliente.RegFactuSistemaFacturacion(facAPresentar);
        }

        public Verifactu.RespuestaConsultaFactuSistemaFacturacionType PeticionAEATConsultaCliente(ConsultaFactuSistemaFacturacionType consulta, string action = "RegistroAlta")
        {
            sfPortTypeVerifactuClient cliente = CrearClienteVerifactu();

            if (config.TipoEntorno != "PROD")
            {
                consulta = MockPeticionDebugConsulta(consulta);
            }
            return cliente.ConsultaFactuSistemaFacturacion(consulta);
        }

        /// <summary>
        /// Each call creates a new client and downloads the certificate again.
        /// </summary>
        private sfPortTypeVerifactuClient CrearClienteVerifactu()
        {
            // URLEnvioVerifactu must be an absolute URI, or this constructor throws
            // UriFormatException. Its scheme also selects the binding's security mode.
            Uri uri = new Uri(Config.URLEnvioVerifactu);
            var binding = GetBasicHttpBinding(uri);
            var endpointAddress = new EndpointAddress(uri);
            sfPortTypeVerifactuClient cliente = new sfPortTypeVerifactuClient(binding, endpointAddress);

            // Configurar seguridad TLS
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

            // Cargar certificado desde Azure Key Vault
            X509Certificate2 certificate = AzureHelper.ObtenerCertificadoAzure(config.NombreCertificadoAzure).Result; ;

            // Asignar credenciales
            cliente.ClientCredentials.ClientCertificate.Certificate = certificate;
            cliente.ClientCredentials.UseIdentityConfiguration = true;
            cliente.ClientCredentials.SupportInteractive = true;
            return cliente;
        }
        private RegFactuSistemaFacturacion MockPeticionDebug(RegFactuSistemaFacturacion facAPresentar)
        {
            // Only the header's issuer fields and the issuer references inside alta records are
            // rewritten, and other record kinds pass through unchanged. Cabecera.ObligadoEmision
            // and RegistroFactura must be non-null, and each alta record must have Encadenamiento
            // set, or a NullReferenceException follows.
            facAPresentar.Cabecera.ObligadoEmision.NIF = "B00000000";
            facAPresentar.Cabecera.ObligadoEmision.NombreRazon = "Welnerio System";
            foreach (var item in facAPresentar.RegistroFactura)
            {
                if (item.Item is RegistroFacturacionAltaType registro)
                {
                    // The values are copied from the header fields just set, so the header and
                    // every alta record carry the same issuer.
                    registro.IDFactura.IDEmisorFactura = facAPresentar.Cabecera.ObligadoEmision.NIF;
                    registro.NombreRazonEmisor = facAPresentar.Cabecera.ObligadoEmision.NombreRazon;
                    if (registro?.FacturasRectificadas?.Length > 0)
                    {
                        // Only the first rectified invoice gets the new issuer, and any later
                        // entries keep theirs.
                        registro.FacturasRectificadas[0].IDEmisorFactura = facAPresentar.Cabecera.ObligadoEmision.NIF;
                    }
                    // When Item holds any other type, the chain link is left as is.
                    if (registro.Encadenamiento.Item is EncadenamientoFacturaAnteriorType encadenamiento)
                    {
                        encadenamiento.IDEmisorFactura = facAPresentar.Cabecera.ObligadoEmision.NIF;
                    }
                }
            }
            return facAPresentar;
        }

        private ConsultaFactuSistemaFacturacionType MockPeticionDebugConsulta(ConsultaFactuSistemaFacturacionType datosConsulta)
        {
            var obligadoEmision = new ObligadoEmisionConsultaType();
            obligadoEmision.NIF = "B00000000";
            obligadoEmision.NombreRazon = "Welnerio System S.L.";
            // Any header the caller set is discarded and replaced with one that holds only the
            // fixed issuer.
            datosConsulta.Cabecera = new CabeceraConsultaSf();
            datosConsulta.Cabecera.Item = obligadoEmision;
            return datosConsulta;
        }

        public string PeticionAEAT(string facXml, string action = "RegistroAlta")
        {
            //Código para enviar facturas a la AEAT
            string Result = "";

            // Three literal replacements turn the serialized document into a SOAP request. The
            // utf-16 declaration becomes the opening of the envelope, Header and Body, with all
            // four namespaces declared on the envelope. The root start tag, whose attributes must
            // match character for character, becomes the prefixed sum:RegFactuSistemaFacturacion,
            // and the root end tag also closes Body and Envelope. If any searched text differs,
            // that part is left unchanged.
            facXml = facXml.Replace("<?xml version=\"1.0\" encoding=\"utf-16\"?>", "<soapenv:Envelope xmlns:soapenv=\"http://schemas.xmlsoap.org/soap/envelope/\" xmlns:sum1=\"https://www2.agenciatributaria.gob.es/static_files/common/internet/dep/aplicaciones/es/aeat/tike/cont/ws/SuministroInformacion.xsd\" xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\" xmlns:sum=\"https://www2.agenciatributaria.gob.es/static_files/common/internet/dep/aplicaciones/es/aeat/tike/cont/ws/SuministroLR.xsd\" xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\"><soapenv:Header/><soapenv:Body>");
            facXml = facXml.Replace("<RegFactuSistemaFacturacion xmlns:sum1=\"https://www2.agenciatributaria.gob.es/static_files/common/internet/dep/aplicaciones/es/aeat/tike/cont/ws/SuministroInformacion.xsd\" xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\" xmlns:sum=\"https://www2.agenciatributaria.gob.es/static_files/common/internet/dep/aplicaciones/es/aeat/tike/cont/ws/SuministroLR.xsd\" xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\">", "<sum:RegFactuSistemaFacturacion>");
            facXml = facXml.Replace("</RegFactuSistemaFacturacion>", "</sum:RegFactuSistemaFacturacion></soapenv:Body></soapenv:Envelope>");
            try
            {
                System.Xml.XmlDocument xmlDoc = new System.Xml.XmlDocument();
                xmlDoc.LoadXml(facXml.Replace("utf-16", "utf-8"));
                System.Net.HttpWebRequest req;
                // The action string becomes the SOAPAction header.
                req = CreateWebRequest(Config.URLEnvioVerifactu, action);
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                // Each send downloads the certificate again, which means one Azure AD token
                // request plus two Key Vault requests before the invoice is posted.
                X509Certificate2 certificate = AzureHelper.ObtenerCertificadoAzure(config.NombreCertificadoAzure).Result;

                var certObtenido = certificate?.SubjectName;

                // Both checks throw inside the try. The catch rethrows them wrapped, keeping their
                // message.
                if (certificate == null) throw new System.ArgumentNullException("Certificate is null. Maybe serial number in configuration was wrong.");
                if (certificate.NotAfter < DateTime.Now) throw new System.ArgumentNullException(string.Format("Certificate is out of date. NotAfter: {0}.", certificate.NotAfter));

                // The certificate is offered as the TLS client certificate, so it needs its
                // private key.
                req.ClientCertificates.Add(certificate);

                using (Stream stmReq = req.GetRequestStream())
                {
                    // After the replacements the document has no declaration, so Save writes it as
                    // UTF-8, which matches the request's content type.
                    xmlDoc.Save(stmReq);
                }

                var response = (HttpWebResponse)req.GetResponse();

                var headerResponse = response.StatusDescription;

                Stream oStreamResponse;
                oStreamResponse = response.GetResponseStream();
                using (var reader = new StreamReader(oStreamResponse))
                {
                    Result = reader.ReadToEnd();
                    reader.Close();
                    oStreamResponse.Close();
                    response.Close();
                }

                // Strips the reply envelope by exact text, so the remaining XML has the response
                // element as its root only when the service writes exactly these tags. The query
                // sender below also accepts a double-quoted Body Id and an expanded empty Header.
                Result = Result.Replace("<env:Envelope xmlns:env=\"http://schemas.xmlsoap.org/soap/envelope/\">", "");
                Result = Result.Replace("<env:Header/>", "");
                Result = Result.Replace("<env:Body Id='Body'>", "");
                Result = Result.Replace("</env:Body>", "");
                Result = Result.Replace("</env:Envelope>", "");
            }
            catch (Exception ex)
            {
                // Any failure, including a non-2xx reply that GetResponse raises as a
                // WebException, is rethrown wrapping the original exception.
                throw ErrorPeticion(ex, Result);
            }
            return Result;
        }

        /// <summary>
        /// The exception the hand-built senders throw: its message is the body of an error reply,
        /// else the reply already read, else the original message.
        /// </summary>
        private static Exception ErrorPeticion(Exception ex, string result)
        {
            // A WebException raised for a non-2xx reply still carries that response, and its body
            // replaces whatever result had been read.
            if (ex is WebException we && we.Response != null)
            {
                using (var errReader = new StreamReader(we.Response.GetResponseStream()))
                {
                    result = errReader.ReadToEnd();
                }
            }
            // For example, a failure before any reply, with result still empty, keeps ex.Message.
            // The original exception is always kept as InnerException.
            return new Exception(string.IsNullOrEmpty(result) ? ex.Message : result, ex);
        }

        /// <summary>
        /// This is the query counterpart of the string PeticionAEAT, with its own root tag to
        /// rename and more envelope spellings to strip.
        /// </summary>
        public string PeticionAEATConsulta(string facXml, string action = "ConsultaFactuSistemaFacturacion")
        {
            //Código para enviar facturas a la AEAT
            string Result = "";

            facXml = facXml.Replace("<?xml version=\"1.0\" encoding=\"utf-16\"?>", "<soapenv:Envelope xmlns:soapenv=\"http://schemas.xmlsoap.org/soap/envelope/\" xmlns:sum=\"https://www2.agenciatributaria.gob.es/static_files/common/internet/dep/aplicaciones/es/aeat/tike/cont/ws/SuministroInformacion.xsd\" xmlns:con=\"https://www2.agenciatributaria.gob.es/static_files/common/internet/dep/aplicaciones/es/aeat/tike/cont/ws/ConsultaLR.xsd\"><soapenv:Header/><soapenv:Body>");
            // Renames the serialized root ConsultaFactuSistemaFacturacionType to
            // con:ConsultaFactuSistemaFacturacion. The attributes in the searched text must appear
            // in the same order the serializer wrote them.
            facXml = facXml.Replace("<ConsultaFactuSistemaFacturacionType xmlns:con=\"https://www2.agenciatributaria.gob.es/static_files/common/internet/dep/aplicaciones/es/aeat/tike/cont/ws/ConsultaLR.xsd\" xmlns:sum=\"https://www2.agenciatributaria.gob.es/static_files/common/internet/dep/aplicaciones/es/aeat/tike/cont/ws/SuministroInformacion.xsd\">", "<con:ConsultaFactuSistemaFacturacion>");
            facXml = facXml.Replace("</ConsultaFactuSistemaFacturacionType>", "</con:ConsultaFactuSistemaFacturacion></soapenv:Body></soapenv:Envelope>");
            try
            {
                System.Xml.XmlDocument xmlDoc = new System.Xml.XmlDocument();
                xmlDoc.LoadXml(facXml.Replace("utf-16", "utf-8"));
                System.Net.HttpWebRequest req;
                req = CreateWebRequest(Config.URLEnvioVerifactu, action);
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                X509Certificate2 certificate = AzureHelper.ObtenerCertificadoAzure(config.NombreCertificadoAzure).Result;

                var certObtenido = certificate?.SubjectName;

                if (certificate == null) throw new System.ArgumentNullException("Certificate is null. Maybe serial number in configuration was wrong.");
                if (certificate.NotAfter < DateTime.Now) throw new System.ArgumentNullException(string.Format("Certificate is out of date. NotAfter: {0}.", certificate.NotAfter));

                req.ClientCertificates.Add(certificate);

                using (Stream stmReq = req.GetRequestStream())
                {
                    xmlDoc.Save(stmReq);
                }

                var response = (HttpWebResponse)req.GetResponse();

                var headerResponse = response.StatusDescription;

                Stream oStreamResponse;
                oStreamResponse = response.GetResponseStream();
                using (var reader = new StreamReader(oStreamResponse))
                {
                    Result = reader.ReadToEnd();
                    reader.Close();
                    oStreamResponse.Close();
                    response.Close();
                }

                Result = Result.Replace("<env:Envelope xmlns:env=\"http://schemas.xmlsoap.org/soap/envelope/\">", "");
                Result = Result.Replace("<env:Header/>", "");
                // Both forms of the empty Header and both quote styles of the Body Id are removed,
                // so either spelling leaves the response element as the root.
                Result = Result.Replace("<env:Header></env:Header>", "");
                Result = Result.Replace("<env:Body Id=\"Body\">", "");
                Result = Result.Replace("<env:Body Id='Body'>", "");
                Result = Result.Replace("</env:Body>", "");
                Result = Result.Replace("</env:Envelope>", "");
            }
            catch (Exception ex)
            {
                throw ErrorPeticion(ex, Result);
            }
            return Result;
        }

        private static HttpWebRequest CreateWebRequest(string url, string action)
        {
            // WebRequest.Create returns an HttpWebRequest only for http and https URLs, and any
            // other scheme makes this cast throw.
            HttpWebRequest webRequest = (HttpWebRequest)System.Net.WebRequest.Create(url);
            webRequest.Headers.Add("SOAPAction", action);
            // Declares UTF-8, which is the encoding XmlDocument.Save uses for a request body that
            // has no declaration.
            webRequest.ContentType = "text/xml;charset=\"utf-8\"";
            webRequest.Accept = "text/xml";
            webRequest.Method = "POST";
            return webRequest;
        }

        public X509Certificate2 CreateCert()
        {
            try
            {
                var inv = new System.Security.Cryptography.RSACryptoServiceProvider();
                // Loads the PFX file at RutaCertificado using PassCertificado. A missing file or a
                // wrong password returns null instead of throwing.
                return new System.Security.Cryptography.X509Certificates.X509Certificate2(Config.RutaCertificado, Config.PassCertificado);
            }
            catch (Exception)
            {
                return null;
            }
        }

        public static BasicHttpBinding GetBasicHttpBinding(Uri uri)
        {
            // The message size and every reader quota are set to int.MaxValue so that large
            // replies are not rejected by the default limits, and a send may take up to ten
            // minutes. Transport security, which presents the client certificate, is used only for
            // https URLs, and an http URL gets no security at all.
            return new BasicHttpBinding()
            {
                MaxReceivedMessageSize = int.MaxValue,
                ReaderQuotas = new XmlDictionaryReaderQuotas()
                {
                    MaxStringContentLength = int.MaxValue,
                    MaxDepth = int.MaxValue,
                    MaxArrayLength = int.MaxValue,
                    MaxBytesPerRead = int.MaxValue,
                    MaxNameTableCharCount = int.MaxValue
                },
                SendTimeout = new TimeSpan(0, 10, 0),
                Security =
                {
                    Mode = uri.Scheme == Uri.UriSchemeHttps ? BasicHttpSecurityMode.Transport : BasicHttpSecurityMode.None,
                    Transport =
                    {
                        ClientCredentialType = System.ServiceModel.HttpClientCredentialType.Certificate,
                        ProxyCredentialType = HttpProxyCredentialType.None,
                        Realm = ""
                    },
                    Message =
                    {
                        ClientCredentialType = BasicHttpMessageCredentialType.UserName,
                        AlgorithmSuite = System.ServiceModel.Security.SecurityAlgorithmSuite.Default
                    }
                },
                BypassProxyOnLocal = false,
                HostNameComparisonMode = HostNameComparisonMode.StrongWildcard,
                TransferMode = TransferMode.Buffered,
                UseDefaultWebProxy = true
            };
        }

        /// <summary>
        /// Posts an already built XmlDocument unchanged to the given URL with the given certificate
        /// and a fixed RegistroAlta SOAPAction. Nothing wraps or unwraps an envelope here, so the
        /// document must already be a full SOAP request, and the reply is returned raw.
        /// </summary>
        public string EnvioAEATFactura(XmlDocument facXml, string url, X509Certificate2 certificate)
        {
            //Código para enviar facturas a la AEAT
            string result = "";

            try
            {
                System.Net.HttpWebRequest req;
                req = CreateWebRequest(url, "RegistroAlta");
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

                var certObtenido = certificate?.SubjectName;

                // Both checks throw inside the try, so they reach the caller as a plain Exception
                // whose message is the full ToString of the original.
                if (certificate == null) throw new System.ArgumentNullException("Certificate is null. Maybe serial number in configuration was wrong.");
                if (certificate.NotAfter < DateTime.Now) throw new System.ArgumentNullException(string.Format("Certificate is out of date. NotAfter: {0}.", certificate.NotAfter));

                req.ClientCertificates.Add(certificate);

                using (Stream stmReq = req.GetRequestStream())
                {
                    facXml.Save(stmReq);
                }

                var response = (HttpWebResponse)req.GetResponse();

                var headerResponse = response.StatusDescription;


                Stream oStreamResponse;
                oStreamResponse = response.GetResponseStream();
                using (var reader = new StreamReader(oStreamResponse))
                {
                    result = reader.ReadToEnd();
                    reader.Close();
                    oStreamResponse.Close();
                    response.Close();
                }
            }
            catch (Exception e)
            {
                // Unlike ErrorPeticion, this keeps no InnerException and does not read an error
                // reply's body. The message holds the original exception's type, message and stack
                // trace.
                throw new Exception(e.ToString());
            }
            return result;

        }
    }
}
