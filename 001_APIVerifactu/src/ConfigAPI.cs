/*
 * Loads the API's settings once from the application's appSettings section into public fields: the
 * certificate path and password, the service URL, the environment type and the Key Vault
 * certificate name.
 */
using System.Configuration;

namespace APIVerifactu
{
    public class ConfigAPI
    {

        public string RutaCertificado;
        public string PassCertificado;
        public string URLEnvioVerifactu;
        public string TipoEntorno;
        public string NombreCertificadoAzure;


        public string ReadSetting(string key)
        {
            try
            {
                var appSettings = ConfigurationManager.AppSettings;
                // A missing key or an unreadable configuration gives an empty string, never null.
                // In either case TipoEntorno then differs from "PROD", so the senders apply their
                // non-production rewrite.
                return appSettings[key] ?? "";
            }
            catch (ConfigurationErrorsException)
            {
                return "";
            }
        }

        public ConfigAPI(string entorno = "")
        {
            RutaCertificado = ReadSetting("APIVerifactuRutaCertificado");
            PassCertificado = ReadSetting("APIVerifactuPassCertificado");
            URLEnvioVerifactu = ReadSetting("APIVerifactuURLEnvioVerifactu");
            TipoEntorno = ReadSetting("TipoEntorno");
            NombreCertificadoAzure = ReadSetting("NombreCertificadoAzure");
        }
    }
}
