/*
 * Builds the strings a Verifactu record needs. GetReferenciaRegistro joins the record's fields in
 * a fixed order as name=value pairs separated by '&', and GetHashVerifactu turns such a string
 * into an uppercase SHA-256 hex digest. CodificarQR appends URL-encoded query parameters to a
 * prefix the caller supplies. A record's huellaAnterior goes into its own hash input, which links
 * each hash to the one before it.
 */
using System;
using System.Globalization;
using System.IO;
using System.Net;
using System.Security.Cryptography;
using System.Text;

namespace APIVerifactu
{
    public static class VerifactuHelper
    {
        public static string GetReferenciaRegistro(string idEmisorFactura, string numFacturaSerie, DateTime fechaExpedicion, string tipoFactura, decimal cuotaTotal, decimal importeTotal, string huellaAnterior, DateTime fechaUsoHorarioRegistro)
        {
            StringBuilder sb = new StringBuilder();
            // Values are appended raw with no escaping, so an '&' or '=' inside a value appears
            // unchanged. Amounts use the invariant culture with two decimals, so 21 gives "21.00"
            // and 1234.5 gives "1234.50", never with a comma. A null previous hash becomes an
            // empty Huella= field, and a lowercase one is uppercased.
            sb.Append("IDEmisorFactura=").Append(idEmisorFactura).Append("&")
                          .Append("NumSerieFactura=").Append(numFacturaSerie).Append("&")
                          .Append("FechaExpedicionFactura=").Append(fechaExpedicion.ToString("dd-MM-yyyy")).Append("&")
                          .Append("TipoFactura=").Append(tipoFactura).Append("&")
                          .Append("CuotaTotal=").Append(cuotaTotal.ToString("0.00", CultureInfo.InvariantCulture)).Append("&")
                          .Append("ImporteTotal=").Append(importeTotal.ToString("0.00", CultureInfo.InvariantCulture)).Append("&")
                          .Append("Huella=").Append((huellaAnterior ?? "").ToUpper()).Append("&")
                          .Append("FechaHoraHusoGenRegistro=").Append(fechaUsoHorarioRegistro.ToString("yyyy-MM-ddTHH:mm:sszzz"));

            return sb.ToString();
        }

        public static string GetHashVerifactu(string msg)
        {
            using (SHA256 sha256 = SHA256.Create())
            {
                byte[] hashValue = sha256.ComputeHash(Encoding.UTF8.GetBytes(msg));
                // BitConverter turns the 32 hash bytes into "AB-12-..." form, and removing the
                // dashes leaves 64 uppercase hex characters.
                return BitConverter.ToString(hashValue).Replace("-", "").ToUpper();
            }
        }

        public static string CodificarQR(string prefijo, string nif, string numSerie, DateTime fecha, decimal importe)
        {
            // prefijo is copied as is, so it must already end with the character that starts or
            // continues the query, such as '?'. Each value is URL-encoded: for example, numSerie
            // "A/1" becomes "A%2F1" and a space becomes '+'.
            return new StringBuilder(prefijo)
                          .Append("nif=").Append(EncodeParam(nif)).Append("&")
                          .Append("numserie=").Append(EncodeParam(numSerie)).Append("&")
                          .Append("fecha=").Append(EncodeParam(fecha.ToString("dd-MM-yyyy"))).Append("&")
                          .Append("importe=").Append(EncodeParam(importe.ToString("0.00", CultureInfo.InvariantCulture)))
                          .ToString();
        }

        private static string EncodeParam(string param)
        {
            try
            {
                return WebUtility.UrlEncode(param);
            }
            catch (Exception e)
            {
                throw new ApplicationException("Error al codificar el parámetro " + param, e);
            }
        }
    }
}
