/*
 * Plain data holders that Newtonsoft.Json writes to and reads from the JSON exchanged by
 * DataDisInterface. Request types are serialized as request bodies or split into URL segments.
 * Response types are filled from reply bodies. Property names are written as JSON keys exactly as
 * spelled, so renaming a property changes the key the service receives.
 */
using System.Collections.Generic;

namespace DatadisConsole.ClasesPeticion
{
    /// <summary>
    /// Its two values are not sent as a body: they become the last two path segments of the status
    /// query. It has the same shape as RespuestasOK.
    /// </summary>
    public class GetEstado
    {
        public long timestamp { get; set; }
        public string guid { get; set; }
    }

    /// <summary>
    /// nif and cups become path segments of the delete URL, and the same object is also serialized
    /// as the body of that DELETE.
    /// </summary>
    public class BorrarContrato
    {
        public string nif { get; set; }
        public string cups { get; set; }
    }

    public class BloquearConsumidor
    {
        public string nif { get; set; }
        public bool bloqueado { get; set; }
    }

    /// <summary>
    /// One entry of an error reply: the element that failed and its messages. InterpretaRespuestaKO
    /// walks errores with foreach, so a null list here raises an exception rather than producing an
    /// empty message.
    /// </summary>
    public class RespuestasKO
    {
        public string elemento { get; set; }
        public List<string> errores { get; set; }
    }

    class ConsultaAbonado
    {
        public ContratoPlano[] Contratos { get; set; }
    }

    public class ContratoPlano
    {
        public string nif { get; set; }
        public string nombreabonado { get; set; }
        public string nombre { get; set; }
        public string apellido1 { get; set; }
        public string emailtitular { get; set; }
        public int comercializadora { get; set; }
        public int tarifapeaje { get; set; }
        public string descripcion { get; set; }
        public int DiscriminacionHoraria { get; set; }
        public int ModoControlPotencia { get; set; }
        public string cups { get; set; }
        public string distribuidora { get;  set; }
        public string distripostal { get;  set; }
        public string ineprovincia { get;  set; }
        public string ineciudad { get;  set; }
        public string nombrecalle { get;  set; }
    }

    public class EnvioAutoconsumo
    {
        public string cau { get; set; }
        public string cau_Antiguo { get; set; }
        public string tipoAutoConsumo { get; set; }
        public string seccion { get; set; }
        public string subseccion { get; set; }
        public int potenciaInstaladaGeneracion { get; set; }
        public bool Colectivo { get; set; }
        public bool InstalacionProximaRed { get; set; }
        public bool NoDisponeUnicoContratoSuministro { get; set; }
        public string Tecnologia { get; set; }
    }

    /// <summary>
    /// Top-level body for a new contract. The nested objects serialize as nested JSON objects, and
    /// potenciasContratadas serializes as a JSON array of numbers.
    /// </summary>
    public class InsercionContrato
    {
        public Titular titular { get; set; }
        public Contrato contrato { get; set; }
        public PuntoSuministro puntoSuministro { get; set; }
        public List<decimal> potenciasContratadas { get; set; }
        public AutoConsumo autoConsumo { get; set; }
    }

    public class Titular
    {
        public string nif { get; set; }
        public string nombre { get; set; }
        public string apellido { get; set; }
        public string email { get; set; }
    }

    public class Contrato
    {
        public string comercializadora { get; set; }
        public string tensionConexion { get; set; }
        public string tarifaAcceso { get; set; }
        public string discriminacionHoraria { get; set; }
        public int tipoPunto { get; set; }
        public int modoControlPotencia { get; set; }
        /// <summary>
        /// Dates are plain strings and are sent unchanged; no format is applied or checked before
        /// serialization.
        /// </summary>
        public string fechaInicioContrato { get; set; }
        public string fechaFinContrato { get; set; }
        public string CNAE { get; set; }
    }

    public class PuntoSuministro
    {
        public string cups { get; set; }
        public string distribuidora { get; set; }
        public string codigoPostal { get; set; }
        public string provincia { get; set; }
        public string municipio { get; set; }
        public string direccion { get; set; }
    }

    public class AutoConsumo
    {
        public string cau { get; set; }
        public decimal coeficienteReparto { get; set; }
    }

    /// <summary>
    /// Sent as the body of the maximum-power post. The reply is read as RespuestasOK, so no
    /// registros come back through this type.
    /// </summary>
    public class MaximasPotencia
    {
        public string cups { get; set; }
        public List<Registro> registros { get; set; }
    }

    public class Registro
    {
        public string fecha { get; set; }
        public string hora { get; set; }
        public decimal medida { get; set; }
        public int periodo { get; set; }
    }

    public class RespuestaEstados
    {
        /// <summary>
        /// Filled only from a 202 Accepted reply to the status query.
        /// </summary>
        public long ultimaPeticionProcesada { get; set; }
        public List<Erroresacumulado> erroresAcumulados { get; set; }
    }

    public class Erroresacumulado
    {
        public string guid { get; set; }
        public string endPoint { get; set; }
        public long timestamp { get; set; }
        public int codigoError { get; set; }
        public string mensaje { get; set; }
    }


    /// <summary>
    /// Deserialized from the 202 Accepted reply of the contract, self-consumption, delete, block
    /// and maximum-power calls.
    /// </summary>
    public class RespuestasOK
    {
        public long timestamp { get; set; }
        public string guid { get; set; }
    }

    /// <summary>
    /// After login only token is read from this type; it becomes the Bearer value of later
    /// requests.
    /// </summary>
    class RespuestaToken
    {
        public string usuario { get; set; }
        public string token { get; set; }
    }
}
