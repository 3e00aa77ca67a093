using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading.Tasks;
using DatadisConsole;
using DatadisConsole.ClasesPeticion;
using Newtonsoft.Json;
using Xunit;

/// <summary>Small metering-platform server on 127.0.0.1: answers each request with Responder and logs it.</summary>
sealed class Plataforma : IDisposable
{
    readonly HttpListener listener = new HttpListener();
    public readonly List<string> Peticiones = new List<string>();
    public Func<string, (int, string)> Responder;
    public string Url { get; }

    public Plataforma(Func<string, (int, string)> responder)
    {
        Responder = responder;
        // Opens and closes a TcpListener on port 0 only to learn a free port for the HttpListener.
        var libre = new TcpListener(IPAddress.Loopback, 0);
        libre.Start();
        Url = "http://127.0.0.1:" + ((IPEndPoint)libre.LocalEndpoint).Port;
        libre.Stop();
        listener.Prefixes.Add(Url + "/");
        listener.Start();
        // Serves requests one at a time on a background thread until Dispose closes the listener,
        // which makes GetContext throw and the loop return.
        Task.Run(() =>
        {
            while (listener.IsListening)
            {
                HttpListenerContext ctx;
                try { ctx = listener.GetContext(); } catch (Exception) { return; }
                string cuerpo = new StreamReader(ctx.Request.InputStream, Encoding.UTF8).ReadToEnd();
                string peticion = ctx.Request.HttpMethod + " " + ctx.Request.Url.AbsolutePath;
                // The entry is logged before the reply is written, so it is in the list by the
                // time the client's call returns. The lock covers the background thread adding
                // while the test thread reads. A missing Authorization header adds nothing,
                // leaving two spaces, as the login test expects.
                lock (Peticiones) Peticiones.Add(peticion + " " + ctx.Request.Headers["Authorization"] + " " + cuerpo);
                // Responder sees only the method and path, not the body.
                var (estado, texto) = Responder(peticion);
                byte[] datos = Encoding.UTF8.GetBytes(texto);
                ctx.Response.StatusCode = estado;
                // KeepAlive false closes each connection after its reply.
                ctx.Response.KeepAlive = false;
                ctx.Response.ContentType = "application/json";
                ctx.Response.OutputStream.Write(datos, 0, datos.Length);
                ctx.Response.Close();
            }
        });
    }

    public void Dispose() => listener.Close();
}

public class DataDisInterfaceTests
{
    /// <summary>
    /// Login returns token tok1; every other request gets 202 with a timestamp and a guid.
    /// </summary>
    static (int, string) Aceptar(string peticion) =>
        peticion == "POST /autenticar" ? (200, "{\"usuario\":\"u\",\"token\":\"tok1\"}") : (202, "{\"timestamp\":1700000000000,\"guid\":\"g-1\"}");

    [Fact]
    public void LoginPostsTheCredentialsAndReturnsTheToken()
    {
        using (var servidor = new Plataforma(Aceptar))
        {
            Assert.Equal("tok1", new DataDisInterface("u", "p", servidor.Url).GetDataDisLogin());
            // Login sends the credentials as JSON with keys usuario and contraseña, and with no
            // Authorization header.
            Assert.Equal(new[] { "POST /autenticar  {\"usuario\":\"u\",\"contraseña\":\"p\"}" }, servidor.Peticiones);
        }
    }

    [Theory]
    [InlineData("EnviarContrato", "POST /contrato")]
    [InlineData("EnviarAutoconsumo", "POST /autoconsumo")]
    [InlineData("EliminarContrato", "DELETE /contrato/B12345678/ES0021000000000001AA")]
    [InlineData("BloquearConsumidor", "POST /consumidor/bloquear")]
    [InlineData("MaximasPotencias", "POST /maximaspotencia")]
    public void SendLogsInOnceThenSendsTheBodyWithTheBearerToken(string trabajo, string ruta)
    {
        using (var servidor = new Plataforma(Aceptar))
        {
            var cliente = new DataDisInterface("u", "p", servidor.Url);
            object datos;
            Func<RespuestasOK> enviar;
            switch (trabajo)
            {
                case "EnviarContrato":
                    var contrato = new InsercionContrato { titular = new Titular { nif = "B12345678" }, potenciasContratadas = new List<decimal> { 3.45m, 4.6m } };
                    datos = contrato; enviar = () => cliente.EnviarContrato(contrato); break;
                case "EnviarAutoconsumo":
                    var autoconsumo = new EnvioAutoconsumo { cau = "ES0021000000000001AAA1", potenciaInstaladaGeneracion = 5 };
                    datos = autoconsumo; enviar = () => cliente.EnviarAutoconsumo(autoconsumo); break;
                case "EliminarContrato":
                    var borrar = new BorrarContrato { nif = "B12345678", cups = "ES0021000000000001AA" };
                    datos = borrar; enviar = () => cliente.EliminarContrato(borrar); break;
                case "BloquearConsumidor":
                    var bloquear = new BloquearConsumidor { nif = "B12345678", bloqueado = true };
                    datos = bloquear; enviar = () => cliente.BloquearConsumidor(bloquear); break;
                default:
                    var maximas = new MaximasPotencia { cups = "ES0021000000000001AA", registros = new List<Registro> { new Registro { fecha = "2024/01/01", hora = "10:00", medida = 2.5m, periodo = 1 } } };
                    datos = maximas; enviar = () => cliente.MaximasPotencias(maximas); break;
            }

            // Two sends go through one client, and the log must show one login followed by two
            // identical requests, so the first login's token is reused.
            RespuestasOK primera = enviar();
            enviar();

            Assert.Equal(1700000000000, primera.timestamp);
            Assert.Equal("g-1", primera.guid);
            // The body must equal Newtonsoft's default serialization of the same object.
            string esperada = ruta + " Bearer tok1 " + JsonConvert.SerializeObject(datos);
            // Substring(0, 16) is exactly "POST /autenticar", which drops the credentials body
            // from the comparison.
            Assert.Equal(new[] { "POST /autenticar", esperada, esperada }, new[] { servidor.Peticiones[0].Substring(0, 16), servidor.Peticiones[1], servidor.Peticiones[2] });
        }
    }

    [Fact]
    public void GetEstadoReadsTheStateOfARequest()
    {
        using (var servidor = new Plataforma(p => p == "POST /autenticar" ? Aceptar(p)
            : (202, "{\"ultimaPeticionProcesada\":1700000000500,\"erroresAcumulados\":[{\"guid\":\"g-1\",\"endPoint\":\"/contrato\",\"timestamp\":1700000000000,\"codigoError\":7,\"mensaje\":\"CUPS desconocido\"}]}")))
        {
            RespuestaEstados estado = new DataDisInterface("u", "p", servidor.Url).GetEstado(new GetEstado { timestamp = 1700000000000, guid = "g-1" });

            // Timestamp and guid go into the path of a GET that sends no body, hence the trailing
            // space.
            Assert.Equal("GET /estado/1700000000000/g-1 Bearer tok1 ", servidor.Peticiones[1]);
            Assert.Equal(1700000000500, estado.ultimaPeticionProcesada);
            Assert.Equal("CUPS desconocido", estado.erroresAcumulados[0].mensaje);
        }
    }

    /// <summary>
    /// Traced: 401 gives a fixed message. A 400 body that is a list of element errors gives one
    /// line per element, with its errors joined by " | ". A 500 with a plain body gives the body. A
    /// 503 with an empty body gives the status name, the description in parentheses, a colon and
    /// the body.
    /// </summary>
    [Theory]
    [InlineData(401, "", "Imposible autenticar. Usuario o contraseña incorrectos.")]
    [InlineData(400, "[{\"elemento\":\"cau\",\"errores\":[\"invalido\",\"longitud\"]},{\"elemento\":\"seccion\",\"errores\":[\"x\"]}]", "cau: invalido | longitud\nseccion: x")]
    [InlineData(500, "servicio no disponible", "servicio no disponible")]
    [InlineData(503, "", "ServiceUnavailable(Service Unavailable): ")]
    public void FailuresBecomeTheExceptionMessage(int estado, string cuerpo, string mensaje)
    {
        // For 401 the login itself fails; for the other statuses login succeeds and the send
        // receives the given status and body.
        using (var servidor = new Plataforma(p => p == "POST /autenticar" && estado != 401 ? Aceptar(p) : (estado, cuerpo)))
        {
            var ex = Assert.Throws<Exception>(() => new DataDisInterface("u", "p", servidor.Url).EnviarAutoconsumo(new EnvioAutoconsumo { cau = "X" }));
            // The expected text separates lines with Environment.NewLine, so it matches on any
            // platform.
            Assert.Equal(mensaje.Replace("\n", Environment.NewLine), ex.Message);
        }
    }

    [Fact]
    public void LoginFailureWithABodyThatIsNotAnErrorListGivesTheStatus()
    {
        using (var servidor = new Plataforma(p => (500, "servicio no disponible")))
        {
            var ex = Assert.Throws<Exception>(() => new DataDisInterface("u", "p", servidor.Url).GetDataDisLogin());
            // At login, a 500 whose body is not an error list gives the status form, unlike the
            // send case above, where the same body alone becomes the message.
            Assert.Equal("InternalServerError(Internal Server Error): servicio no disponible", ex.Message);
        }
    }
}
