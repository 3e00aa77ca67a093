/*
 * Wraps a remote REST service through RestSharp and Newtonsoft.Json: a login trades user and
 * password for a token, and each other public method sends one request carrying that token as a
 * Bearer header. The instance shares two pieces of state across calls: the base URL, defaulted
 * when empty, and the token, fetched by whichever call needs it first and reused afterwards. Each
 * call builds a fresh RestClient for its endpoint and accepts one status code. Other replies
 * become exceptions whose text comes from the service's error list, formatted by
 * InterpretaRespuestaKO, or from the raw status and body.
 */
using DatadisConsole.ClasesPeticion;
using Newtonsoft.Json;
using RestSharp;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;

namespace DatadisConsole
{
    public class DataDisInterface
    {
        /// <summary>
        /// Base URL used when the constructor received an empty string; each endpoint name is
        /// appended after a slash.
        /// </summary>
        const string c_apiurl = "https://apihsdistribuidoras.asemeservicios.com";
        string usuario = string.Empty;
        string password = string.Empty;
        string apiurl = string.Empty;
        /// <summary>
        /// Empty until the first call logs in. From then on every request reuses it, and nothing in
        /// this class clears or renews it.
        /// </summary>
        string tokencabecera = string.Empty;

        /// <summary>
        /// Only stores the three values; no request is made here, so wrong credentials surface on
        /// the first method call.
        /// </summary>
        public DataDisInterface(string usuarioin, string passwordin, string apiurlin)
        {
            usuario = usuarioin;
            password = passwordin;
            apiurl = apiurlin;
        }

        /// <summary>
        /// Returns the token from a successful login. The other methods store it in tokencabecera;
        /// this method does not store it itself.
        /// </summary>
        public string GetDataDisLogin()
        {
            try
            {
                string token = string.Empty;

                // Only the empty string selects the default; a null URL is not replaced. The
                // default is written back to the field, so later calls skip this step.
                if (apiurl == string.Empty)
                {
                    apiurl = c_apiurl;
                }
                string fullapi = string.Format(@"{0}/{1}", apiurl, @"autenticar");

                // Sets TLS 1.2 for the whole process, not just this client. The other methods do
                // not set it themselves; it is in place because their first request is preceded by
                // the login they trigger.
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;
                var client = new RestClient(fullapi);
                client.Timeout = -1;

                var request = new RestRequest(Method.POST);
                request.AddHeader("Content-Type", "application/json");
                // The body is a JSON object with keys usuario and contraseña, and the accented key
                // is sent as written. Null credentials are sent as empty strings, not omitted.
                var stringJson = JsonConvert.SerializeObject(new Dictionary<string, string> { { "usuario", this.usuario ?? string.Empty }, { "contraseña", this.password ?? string.Empty } });
                request.AddParameter("application/json", stringJson, ParameterType.RequestBody);
                request.RequestFormat = DataFormat.Json;
                IRestResponse response = client.Execute(request);

                // Login success is 200 OK, while every other endpoint here expects 202 Accepted.
                if (response.StatusCode == HttpStatusCode.OK)
                {
                    // Only the token is kept. A body that is not a JSON object makes
                    // DeserializeObject throw, and that exception reaches the caller.
                    RespuestaToken rt = JsonConvert.DeserializeObject<RespuestaToken>(response.Content);
                    token = rt.token;
                }
                else
                {
                    // A 401 gets a fixed message without reading the body.
                    if (response.StatusCode == HttpStatusCode.Unauthorized)
                    {
                        throw new Exception(@"Imposible autenticar. Usuario o contraseña incorrectos.");
                    }
                    else
                    {
                        string respuesta = string.Empty;

                        // Other failures are expected to carry a JSON list of element errors. A
                        // body that is empty or not such a list yields null and falls through to
                        // the status-code message.
                        List<RespuestasKO> rk = LeeRespuestasKO(response.Content);
                        if (rk != null && rk.Any())
                        {
                            respuesta = InterpretaRespuestaKO(rk);
                            throw new Exception(respuesta);
                        }
                        else
                        {
                            // This fallback is reached for an empty JSON array, "[]", or a body that
                            // is not an error list. The message shows the status code, the
                            // description and the raw body.
                            throw new Exception(string.Format(@"{0}({1}): {2}", response.StatusCode, response.StatusDescription, response.Content));
                        }
                    }
                }
                return token;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Posts a new contract. The token is fetched before the URL default is applied here, but
        /// login applies the same default itself, so the URL used does not change.
        /// </summary>
        public RespuestasOK EnviarContrato(InsercionContrato datosContrato)
        {
            try
            {
                if (tokencabecera == string.Empty)
                {
                    tokencabecera = this.GetDataDisLogin();
                }

                if (apiurl == string.Empty)
                {
                    apiurl = c_apiurl;
                }

                string fullapi = string.Format(@"{0}/{1}", apiurl, @"contrato");
                var client = new RestSharp.RestClient(fullapi);
                client.Timeout = -1;
                var request = new RestRequest(Method.POST);
                request.AddHeader("Content-Type", "application/json");
                // The cached token is sent as "Bearer <token>". If the service rejects it, the
                // reply comes back through the failure branch below like any other error.
                request.AddHeader("Authorization", string.Format(@"Bearer {0}", this.tokencabecera));
                var stringJson = JsonConvert.SerializeObject(datosContrato);
                request.AddParameter("application/json", stringJson, ParameterType.RequestBody);
                RestSharp.IRestResponse response = client.Execute(request);

                RespuestasOK ro;
                // Only 202 Accepted counts as success; a 200 or any other status is handled as a
                // failure.
                if (response.StatusCode == HttpStatusCode.Accepted)
                {
                    ro = JsonConvert.DeserializeObject<RespuestasOK>(response.Content);
                }
                else
                {
                    string respuesta = string.Empty;

                    List<RespuestasKO> rk;
                    // Unlike the calls that use LeeRespuestasKO, any parse failure here throws
                    // with the raw body as the exception message. A non-JSON reply therefore never
                    // reaches the status-code message.
                    try
                    {
                        rk = JsonConvert.DeserializeObject<List<RespuestasKO>>(response.Content);
                    }
                    catch
                    {
                        throw new Exception(response.Content);
                    }

                    // A body of [] gives an empty list and a body of null gives a null list; both
                    // land in the status-code message.
                    if (rk != null && rk.Any())
                    {
                        respuesta = InterpretaRespuestaKO(rk);
                        throw new Exception(respuesta);
                    }
                    else
                    {
                        throw new Exception(string.Format(@"{0}({1}): {2}", response.StatusCode, response.StatusDescription, response.Content));
                    }
                }
                return ro;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Same flow as EnviarContrato for a self-consumption record, posted to the autoconsumo
        /// endpoint, with the same strict parsing of error bodies.
        /// </summary>
        public RespuestasOK EnviarAutoconsumo(EnvioAutoconsumo datosAutoconsumo)
        {
            try
            {
                if (tokencabecera == string.Empty)
                {
                    tokencabecera = this.GetDataDisLogin();
                }

                if (apiurl == string.Empty)
                {
                    apiurl = c_apiurl;
                }

                string fullapi = string.Format(@"{0}/{1}", apiurl, @"autoconsumo");
                var client = new RestClient(fullapi);
                client.Timeout = -1;
                var request = new RestRequest(Method.POST);
                request.AddHeader("Content-Type", "application/json");
                request.AddHeader("Authorization", string.Format(@"Bearer {0}", this.tokencabecera));
                var stringJson = JsonConvert.SerializeObject(datosAutoconsumo);
                request.AddParameter("application/json", stringJson, ParameterType.RequestBody);
                IRestResponse response = client.Execute(request);

                RespuestasOK ro;
                if (response.StatusCode == HttpStatusCode.Accepted)
                {
                    ro = JsonConvert.DeserializeObject<RespuestasOK>(response.Content);
                }
                else
                {
                    string respuesta = string.Empty;

                    List<RespuestasKO> rk;
                    try
                    {
                        rk = JsonConvert.DeserializeObject<List<RespuestasKO>>(response.Content);
                    }
                    catch
                    {
                        throw new Exception(response.Content);
                    }

                    if (rk != null && rk.Any())
                    {
                        respuesta = InterpretaRespuestaKO(rk);
                        throw new Exception(respuesta);
                    }
                    else
                    {
                        throw new Exception(string.Format(@"{0}({1}): {2}", response.StatusCode, response.StatusDescription, response.Content));
                    }
                }
                return ro;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// The two identifiers become the last two path segments: nif "X1" and cups "Y2" give
        /// {base}/contrato/X1/Y2. The same object is also sent as a JSON body with the DELETE.
        /// </summary>
        public RespuestasOK EliminarContrato(BorrarContrato datosContrato)
        {
            try
            {
                if (tokencabecera == string.Empty)
                {
                    tokencabecera = this.GetDataDisLogin();
                }

                if (apiurl == string.Empty)
                {
                    apiurl = c_apiurl;
                }

                string fullapi = string.Format(@"{0}/{1}/{2}/{3}", apiurl, @"contrato", datosContrato.nif, datosContrato.cups);
                var client = new RestClient(fullapi);
                client.Timeout = -1;
                var request = new RestRequest(Method.DELETE);
                request.AddHeader("Content-Type", "application/json");
                request.AddHeader("Authorization", string.Format(@"Bearer {0}", this.tokencabecera));
                var stringJson = JsonConvert.SerializeObject(datosContrato);
                request.AddParameter("application/json", stringJson, ParameterType.RequestBody);
                IRestResponse response = client.Execute(request);

                RespuestasOK ro;
                if (response.StatusCode == HttpStatusCode.Accepted)
                {
                    ro = JsonConvert.DeserializeObject<RespuestasOK>(response.Content);
                }
                else
                {
                    string respuesta = string.Empty;

                    // Errors here go through LeeRespuestasKO, so an empty or non-JSON body
                    // produces the status-code message instead of becoming the exception text.
                    List<RespuestasKO> rk = LeeRespuestasKO(response.Content);
                    if (rk != null && rk.Any())
                    {
                        respuesta = InterpretaRespuestaKO(rk);
                        throw new Exception(respuesta);
                    }
                    else
                    {
                        throw new Exception(string.Format(@"{0}({1}): {2}", response.StatusCode, response.StatusDescription, response.Content));
                    }
                }
                return ro;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Posts the block flag for a consumer. On 202 Accepted it returns the same timestamp and
        /// guid pair as the other sends.
        /// </summary>
        public RespuestasOK BloquearConsumidor(BloquearConsumidor datosConsumidor)
        {
            try
            {
                if (tokencabecera == string.Empty)
                {
                    tokencabecera = this.GetDataDisLogin();
                }

                if (apiurl == string.Empty)
                {
                    apiurl = c_apiurl;
                }

                string fullapi = string.Format(@"{0}/{1}", apiurl, @"consumidor/bloquear");
                var client = new RestClient(fullapi);
                client.Timeout = -1;
                var request = new RestRequest(Method.POST);
                request.AddHeader("Content-Type", "application/json");
                request.AddHeader("Authorization", string.Format(@"Bearer {0}", this.tokencabecera));
                var stringJson = JsonConvert.SerializeObject(datosConsumidor);
                request.AddParameter("application/json", stringJson, ParameterType.RequestBody);
                IRestResponse response = client.Execute(request);

                RespuestasOK ro;
                if (response.StatusCode == HttpStatusCode.Accepted)
                {
                    ro = JsonConvert.DeserializeObject<RespuestasOK>(response.Content);
                }
                else
                {
                    string respuesta = string.Empty;

                    List<RespuestasKO> rk = LeeRespuestasKO(response.Content);
                    if (rk != null && rk.Any())
                    {
                        respuesta = InterpretaRespuestaKO(rk);
                        throw new Exception(respuesta);
                    }
                    else
                    {
                        throw new Exception(string.Format(@"{0}({1}): {2}", response.StatusCode, response.StatusDescription, response.Content));
                    }
                }
                return ro;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Posts maximum-power readings. The accepted reply is read as RespuestasOK, so only a
        /// timestamp and guid are returned, not readings.
        /// </summary>
        public RespuestasOK MaximasPotencias(MaximasPotencia datosCups)
        {
            try
            {
                if (tokencabecera == string.Empty)
                {
                    tokencabecera = this.GetDataDisLogin();
                }

                if (apiurl == string.Empty)
                {
                    apiurl = c_apiurl;
                }

                string fullapi = string.Format(@"{0}/{1}", apiurl, @"maximaspotencia");
                var client = new RestClient(fullapi);
                client.Timeout = -1;
                var request = new RestRequest(Method.POST);
                request.AddHeader("Content-Type", "application/json");
                request.AddHeader("Authorization", string.Format(@"Bearer {0}", this.tokencabecera));
                var stringJson = JsonConvert.SerializeObject(datosCups);
                request.AddParameter("application/json", stringJson, ParameterType.RequestBody);
                IRestResponse response = client.Execute(request);

                RespuestasOK ro;
                if (response.StatusCode == HttpStatusCode.Accepted)
                {
                    ro = JsonConvert.DeserializeObject<RespuestasOK>(response.Content);
                }
                else
                {
                    string respuesta = string.Empty;

                    List<RespuestasKO> rk = LeeRespuestasKO(response.Content);
                    if (rk != null && rk.Any())
                    {
                        respuesta = InterpretaRespuestaKO(rk);
                        throw new Exception(respuesta);
                    }
                    else
                    {
                        throw new Exception(string.Format(@"{0}({1}): {2}", response.StatusCode, response.StatusDescription, response.Content));
                    }
                }
                return ro;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Queries processing status. Unlike the other calls it sends no body: timestamp 1700 and
        /// guid "g1" give {base}/estado/1700/g1.
        /// </summary>
        public RespuestaEstados GetEstado(GetEstado datosPeticion)
        {
            try
            {
                if (tokencabecera == string.Empty)
                {
                    tokencabecera = this.GetDataDisLogin();
                }

                if (apiurl == string.Empty)
                {
                    apiurl = c_apiurl;
                }

                string fullapi = string.Format(@"{0}/{1}/{2}/{3}", apiurl, @"estado", datosPeticion.timestamp, datosPeticion.guid
                    );
                var client = new RestClient(fullapi);
                client.Timeout = -1;
                var request = new RestRequest(Method.GET);
                request.AddHeader("Content-Type", "application/json");
                request.AddHeader("Authorization", string.Format(@"Bearer {0}", this.tokencabecera));
                IRestResponse response = client.Execute(request);

                RespuestaEstados rde;
                // This GET also expects 202 Accepted; a 200 reply is treated as an error.
                if (response.StatusCode == HttpStatusCode.Accepted)
                {
                    rde = JsonConvert.DeserializeObject<RespuestaEstados>(response.Content);
                }
                else
                {
                    string respuesta = string.Empty;

                    List<RespuestasKO> rk = LeeRespuestasKO(response.Content);
                    if (rk != null && rk.Any())
                    {
                        respuesta = InterpretaRespuestaKO(rk);
                        throw new Exception(respuesta);
                    }
                    else
                    {
                        throw new Exception(string.Format(@"{0}({1}): {2}", response.StatusCode, response.StatusDescription, response.Content));
                    }
                }
                return rde;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Reads the service's error list from a response body. Returns null when the body is
        /// empty or is not such a list.
        /// </summary>
        private List<RespuestasKO> LeeRespuestasKO(string contenido)
        {
            if (string.IsNullOrWhiteSpace(contenido))
            {
                return null;
            }
            try
            {
                // Only JsonException is caught. Valid JSON that is not an array, such as a single
                // object, raises JsonSerializationException, which derives from JsonException, so
                // it also yields null.
                return JsonConvert.DeserializeObject<List<RespuestasKO>>(contenido);
            }
            catch (JsonException)
            {
                return null;
            }
        }

        /// <summary>
        /// Joins every element's errors into one message. Each element becomes "name: e1 | e2", and
        /// elements are separated by Environment.NewLine. For [{cups, [a, b]}, {nif, [c]}] the
        /// result is "cups: a | b", a newline, then "nif: c".
        /// </summary>
        private string InterpretaRespuestaKO(List<RespuestasKO> rk)
        {
            try
            {
                string total = string.Empty;

                foreach (RespuestasKO rko in rk)
                {
                    string elemento = string.Empty;

                    elemento = string.Format("{0}:", rko.elemento);

                    string errores = string.Empty;
                    // A null errores list makes this foreach throw NullReferenceException, which
                    // reaches the caller instead of a message.
                    foreach (string s in rko.errores)
                    {
                        if(errores == string.Empty)
                        {
                            errores = s;
                        }
                        else
                        {
                            errores = string.Format(@"{0} | {1}", errores, s);
                        }
                    }
                    // An element with no errors still gives "name: " with a trailing space,
                    // because errores stays empty.
                    elemento = string.Format(@"{0} {1}", elemento, errores);

                    if (total == string.Empty)
                    {
                        total = elemento;
                    }
                    else
                    {
                        // The format arguments are used out of order: total first, then the
                        // newline, then the new element.
                        total = string.Format(@"{0}{2}{1}", total, elemento, Environment.NewLine);
                    }
                }
                // An empty input list returns the empty string. Callers here only call this after
                // checking Any().
                return total;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }
    }
}
