/*
 * Requests OAuth access tokens from a token endpoint by form-encoded POST, optionally presenting a
 * client certificate. One HttpClient, built in the constructor, serves both the client-credentials
 * request and the token-exchange request. Each method posts its parameters, reads the JSON reply
 * through mJsonUtil.decodeJSON and returns the access_token value. An HTTP error status, or a
 * reply without that key, prints a French message to the console and returns null.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net.Http;
using System.Security.Cryptography.X509Certificates;
using System.Threading.Tasks;
using LordeRia;

namespace DMPLibrary.Tools {
    public class TokenExchangeClient {

        private HttpClient Client;

        public TokenExchangeClient(X509Certificate2 authcertificate) {
            HttpClientHandler handler = new HttpClientHandler();
            // When given, the certificate is offered for TLS client authentication on every
            // request made through this handler; null sends none.
            if (authcertificate != null) {
                handler.ClientCertificates.Add(authcertificate);
            }
            Client = new HttpClient(handler);
        }

        public async Task<string> GetTokenDirectAsync(string tokenEndpoint, string clientId, string clientSecret, string requestedScope, string userId = "") {
            var parameters = new Dictionary<string, string>{
                { "grant_type", "client_credentials" },
                { "client_id", clientId },
                { "client_secret", clientSecret },
                { "scope", requestedScope }
            };
            // user_id is sent only when userId differs from the empty string, which is its
            // default.
            if (userId != "") {
                parameters.Add("user_id", userId);
            }

            var content = new FormUrlEncodedContent(parameters.ToArray());
            HttpResponseMessage response = await Client.PostAsync(tokenEndpoint, content);

            // A non-success status returns null before the body is read, so callers cannot tell it
            // apart from a reply lacking access_token.
            if (!response.IsSuccessStatusCode) {
                Console.WriteLine("Erreur lors de l'échange de jeton : " + response.ReasonPhrase);
                return null;
            }

            string responseString = await response.Content.ReadAsStringAsync();
            Dictionary<string, string> tokenResponse = mJsonUtil.decodeJSON(responseString);

            // Only access_token is taken; any other keys in the reply are ignored.
            if (tokenResponse.ContainsKey("access_token")) {
                return tokenResponse["access_token"];
            } else {
                Console.WriteLine("Erreur : le jeton d'accès n'a pas été trouvé dans la réponse.");
                return null;
            }
        }

        public async Task<string> ExchangeTokenAsync(string tokenEndpoint, string clientId, string clientSecret, string subjectToken, string requestedScope) {
            // Trades subjectToken, declared as an access token, for a new token carrying
            // requestedScope.
            var parameters = new Dictionary<string, string>{
                { "grant_type", "urn:ietf:params:oauth:grant-type:token-exchange" },
                { "client_id", clientId },
                { "client_secret", clientSecret },
                { "subject_token", subjectToken },
                { "subject_token_type", "urn:ietf:params:oauth:token-type:access_token" },
                { "scope", requestedScope }
            };

            var content = new FormUrlEncodedContent(parameters);
            HttpResponseMessage response = await Client.PostAsync(tokenEndpoint, content);

            if (!response.IsSuccessStatusCode) {
                Console.WriteLine("Erreur lors de l'échange de jeton : " + response.ReasonPhrase);
                return null;
            }

            string responseString = await response.Content.ReadAsStringAsync();
            Dictionary<string, string> tokenResponse = mJsonUtil.decodeJSON(responseString);

            if (tokenResponse.ContainsKey("access_token")) {
                return tokenResponse["access_token"];
            } else {
                Console.WriteLine("Erreur : le jeton d'accès n'a pas été trouvé dans la réponse.");
                return null;
            }
        }
    }
}
