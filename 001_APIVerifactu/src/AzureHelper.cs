/*
 * Fetches a client certificate with its private key from Azure Key Vault in two stages: a
 * client-credentials token request to Azure AD for the vault resource, then two authenticated
 * vault requests, one for the certificate's metadata and one for the secret holding its Base64
 * PFX. ObtenerCertificadoAzure drives both stages and turns any failure into a null result, so
 * callers have to test for null. Each call creates its own HttpClient and repeats the whole token
 * and download sequence, and nothing is cached between calls.
 */
using System.Net.Http;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Threading.Tasks;
using System;
using Newtonsoft.Json.Linq;

namespace APIVerifactu
{
    public static class AzureHelper
    {
        public static async Task<X509Certificate2> ObtenerCertificadoAzure(string certificateName)
        {
            string clientId = "YOUR_CLIENT_ID";
            string clientSecret = "YOUR_CLIENT_SECRET";
            string tenantId = "YOUR_TENANT_ID";
            string keyVaultUrl = "https://welnerio.vault.azure.net/";

            X509Certificate2 certificate = null;

            // The token has to come first because both vault requests send it as a Bearer header.
            try
            {
                // 🔹 1. Obtener Token de Azure AD
                string accessToken = await GetAzureADToken(clientId, clientSecret, tenantId);

                // 🔹 2. Obtener Certificado de Azure Key Vault usando el token
                certificate = await GetCertificateFromKeyVault(keyVaultUrl, certificateName, accessToken);

            }
            catch (Exception)
            {
            }

            return certificate;
        }

        private static async Task<string> GetAzureADToken(string clientId, string clientSecret, string tenantId)
        {
            using (HttpClient client = new HttpClient())
            {
                // This is the v1 token endpoint, which takes a resource parameter (here the Key
                // Vault audience) instead of a scope.
                string url = $"https://login.microsoftonline.com/{tenantId}/oauth2/token";

                // The client values are URL encoded so that '&', '=' or '+' in them do not change
                // how the form is parsed.
                var data = new StringContent(
                    $"resource=https://vault.azure.net&client_id={Uri.EscapeDataString(clientId)}&client_secret={Uri.EscapeDataString(clientSecret)}&grant_type=client_credentials",
                    Encoding.UTF8,
                    "application/x-www-form-urlencoded");

                HttpResponseMessage response = await client.PostAsync(url, data);
                string responseString = await response.Content.ReadAsStringAsync();

                // The body is read before this check, so the thrown message carries Azure AD's
                // error reply.
                if (!response.IsSuccessStatusCode)
                {
                    throw new Exception("Error autenticando en Azure AD: " + responseString);
                }

                JObject json = JObject.Parse(responseString);
                // Yields null instead of throwing when the reply has no access_token field.
                return json["access_token"]?.ToString();

            }
        }

        private static async Task<X509Certificate2> GetCertificateFromKeyVault(string keyVaultUrl, string certificateName, string accessToken)
        {
            using (HttpClient client = new HttpClient())
            {
                // 🔹 1️⃣ Obtener los metadatos del certificado
                string certUrl = $"{keyVaultUrl}certificates/{certificateName}?api-version=7.3";

                client.DefaultRequestHeaders.Authorization = new System.Net.Http.Headers.AuthenticationHeaderValue("Bearer", accessToken);

                HttpResponseMessage response = await client.GetAsync(certUrl);
                string responseString = await response.Content.ReadAsStringAsync();

                if (!response.IsSuccessStatusCode)
                {
                    throw new Exception("Error obteniendo metadatos del certificado: " + responseString);
                }

                // Obtener el `kid` del certificado (identificador del secreto con la clave privada)
                string keyIdentifier = ExtractKeyIdentifier(responseString);

                // 🔹 2️⃣ Obtener la clave privada en PFX
                string secretUrl = $"{keyVaultUrl}secrets/{certificateName}?api-version=7.3";
                response = await client.GetAsync(secretUrl);
                responseString = await response.Content.ReadAsStringAsync();

                if (!response.IsSuccessStatusCode)
                {
                    throw new Exception("Error obteniendo la clave privada del certificado: " + responseString);
                }

                string base64Pfx = ExtractSecretValue(responseString);

                // 🔹 3️⃣ Convertir de Base64 a Bytes
                byte[] pfxBytes = Convert.FromBase64String(base64Pfx);

                // The PFX bytes are loaded with no password argument.
                return new X509Certificate2(pfxBytes);
            }
        }

        // Función para extraer el `kid` de la respuesta JSON
        private static string ExtractKeyIdentifier(string jsonResponse)
        {
            // Finds the first "kid":" and skips its 7 characters, then reads up to the next quote.
            // It matches only when nothing, not even whitespace, separates the colon from the
            // quote.
            int start = jsonResponse.IndexOf("\"kid\":\"") + 7;
            int end = jsonResponse.IndexOf("\"", start);
            return jsonResponse.Substring(start, end - start);
        }

        private static string ExtractSecretValue(string jsonResponse)
        {
            // Works the same way as ExtractKeyIdentifier, but with the 9-character "value":"
            // pattern. The first such key in the reply is the one taken.
            int start = jsonResponse.IndexOf("\"value\":\"") + 9;
            int end = jsonResponse.IndexOf("\"", start);
            return jsonResponse.Substring(start, end - start);
        }

        private class AzureTokenResponse
        {
            public string token_type { get; set; }
            public string access_token { get; set; }
        }
    }
}
