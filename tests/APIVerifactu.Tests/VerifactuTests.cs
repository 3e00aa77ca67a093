/*
 * Unit tests of VerifactuHelper's chain text, hash and QR URL, and tests of VerifactuAPI. The API
 * tests send an invoice document over HTTPS to a one-shot TLS server on the loopback address and
 * load the client certificate from a pfx. The sending test starts the server task first, calls
 * EnvioAEATFactura on the test thread, and then awaits the server's record of what it received to
 * check it. The API tests rely on verifactu-test.pfx and its password sitting beside the compiled
 * tests.
 */
using System;
using System.IO;
using System.Net;
using System.Net.Security;
using System.Net.Sockets;
using System.Security.Authentication;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Threading.Tasks;
using System.Xml;
using APIVerifactu;
using Xunit;

public class VerifactuHelperTests
{
    // The record of the tax agency's published hash example; its chain text hashes to the published value.
    [Fact]
    public void KnownRecordGivesItsChainTextAndHash()
    {
        var registro = new DateTime(2024, 1, 1, 19, 20, 30);
        // Traced: the date becomes 01-01-2024, the amounts keep two decimals with a point, and the
        // null previous hash gives an empty Huella=. The timestamp is ISO with the local offset,
        // which is why the expected string appends registro's own zzz offset.
        string texto = VerifactuHelper.GetReferenciaRegistro("89890001K", "12345678/G33", new DateTime(2024, 1, 1), "F1", 12.35m, 123.45m, null, registro);
        Assert.Equal("IDEmisorFactura=89890001K&NumSerieFactura=12345678/G33&FechaExpedicionFactura=01-01-2024&TipoFactura=F1&CuotaTotal=12.35&ImporteTotal=123.45&Huella=&FechaHoraHusoGenRegistro=2024-01-01T19:20:30" + registro.ToString("zzz"), texto);
        // This hashes a fixed text written with +01:00, so the result does not depend on the
        // machine's zone; the expected value is 64 uppercase hex characters.
        Assert.Equal("3C464DAF61ACB827C65FDA19F352A4E3BDC2C640E9E9FC4CC058073F38F12F60",
            VerifactuHelper.GetHashVerifactu("IDEmisorFactura=89890001K&NumSerieFactura=12345678/G33&FechaExpedicionFactura=01-01-2024&TipoFactura=F1&CuotaTotal=12.35&ImporteTotal=123.45&Huella=&FechaHoraHusoGenRegistro=2024-01-01T19:20:30+01:00"));
    }

    [Fact]
    public void QrEncodesTheSlashOfTheSeries()
    {
        // Traced: the slash in 12345678/G33 becomes %2F, the date is dd-MM-yyyy, and 241.4 is
        // written as 241.40. The base URL is used as given, including its trailing question mark.
        Assert.Equal("https://x/qr?nif=89890001K&numserie=12345678%2FG33&fecha=01-01-2024&importe=241.40",
            VerifactuHelper.CodificarQR("https://x/qr?", "89890001K", "12345678/G33", new DateTime(2024, 1, 1), 241.4m));
    }
}

public class VerifactuApiTests
{
    const string Password = "verifactu-test";
    /// <summary>
    /// Folder of the compiled test assembly, where the pfx file is expected.
    /// </summary>
    static readonly string Carpeta = Path.GetDirectoryName(new Uri(typeof(VerifactuApiTests).Assembly.CodeBase).LocalPath);
    static X509Certificate2 Certificado() => new X509Certificate2(Path.Combine(Carpeta, "verifactu-test.pfx"), Password);

    [Fact]
    public async Task EnvioAEATFacturaPostsOverHttpsWithTheClientCertificate()
    {
        var cert = Certificado();
        // Port 0 lets the system pick a free port, which is then read back from LocalEndpoint.
        var listener = new TcpListener(IPAddress.Loopback, 0);
        listener.Start();
        int port = ((IPEndPoint)listener.LocalEndpoint).Port;
        // Minimal HTTPS server: TLS with a client certificate, one request, one reply.
        Task<string> servidor = Task.Run(() =>
        {
            using (var tcp = listener.AcceptTcpClient())
            using (var ssl = new SslStream(tcp.GetStream(), false, (s, c, ch, e) => true))
            {
                // The true argument requires a client certificate, and the validation callback
                // above accepts whichever one arrives, so the test can read its subject
                // afterwards.
                ssl.AuthenticateAsServer(cert, true, SslProtocols.Tls12, false);
                var reader = new StreamReader(ssl, Encoding.UTF8);
                var cabeceras = new StringBuilder();
                int longitud = 0;
                // Reads header lines until the blank line that ends them, keeping Content-Length
                // so it knows how much body follows.
                for (string linea; (linea = reader.ReadLine()) != "";)
                {
                    cabeceras.AppendLine(linea);
                    // 15 is the length of "Content-Length:", so Substring keeps only the number.
                    if (linea.StartsWith("Content-Length:", StringComparison.OrdinalIgnoreCase)) longitud = int.Parse(linea.Substring(15).Trim());
                }
                var cuerpo = new char[longitud];
                // Read may return fewer characters than asked for, so this loops until the whole
                // body is in.
                for (int leido = 0; leido < longitud;) leido += reader.Read(cuerpo, leido, longitud - leido);
                byte[] respuesta = Encoding.UTF8.GetBytes("<respuesta>Correcto</respuesta>");
                // Connection: close and an exact Content-Length tell the client where the reply
                // ends.
                byte[] cabecera = Encoding.ASCII.GetBytes("HTTP/1.1 200 OK\r\nContent-Type: text/xml\r\nConnection: close\r\nContent-Length: " + respuesta.Length + "\r\n\r\n");
                ssl.Write(cabecera);
                ssl.Write(respuesta);
                // Returns the client certificate subject, a newline, the headers and the body,
                // which the asserts check by prefix, content and suffix.
                return ssl.RemoteCertificate?.Subject + "\n" + cabeceras + new string(cuerpo);
            }
        });
        // Makes the client side accept the loopback server's certificate, which is the test pfx.
        ServicePointManager.ServerCertificateValidationCallback = (s, c, ch, e) => true;
        var doc = new XmlDocument();
        doc.LoadXml("<factura>1</factura>");

        string texto = new VerifactuAPI("").EnvioAEATFactura(doc, "https://127.0.0.1:" + port + "/aeat", cert);

        Assert.Equal("<respuesta>Correcto</respuesta>", texto);
        string peticion = await servidor;
        listener.Stop();
        Assert.StartsWith("CN=127.0.0.1\nPOST /aeat ", peticion);
        Assert.Contains("SOAPAction: RegistroAlta", peticion);
        Assert.EndsWith("<factura>1</factura>", peticion);
    }

    [Fact]
    public void EnvioAEATFacturaWithoutCertificateFails()
    {
        var doc = new XmlDocument();
        doc.LoadXml("<factura>1</factura>");
        // Throws<Exception> matches only that exact type, not a subclass.
        var ex = Assert.Throws<Exception>(() => new VerifactuAPI("").EnvioAEATFactura(doc, "https://127.0.0.1:1/aeat", null));
        Assert.Contains("Certificate is null", ex.Message);
    }

    [Fact]
    public void CreateCertReadsThePfxNamedInTheConfig()
    {
        // The setting names the file relative to the working folder, as a deployed program has it.
        Directory.SetCurrentDirectory(Carpeta);
        var api = new VerifactuAPI("");
        Assert.Equal("CN=127.0.0.1", api.CreateCert()?.Subject);
        // With a wrong password, CreateCert is expected to return null rather than throw.
        api.Config.PassCertificado = "otra";
        Assert.Null(api.CreateCert());
    }
}
