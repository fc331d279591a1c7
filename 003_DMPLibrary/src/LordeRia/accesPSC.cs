/*
 * Signs a health professional in to Pro Santé Connect through an HTTP relay and keeps the
 * resulting tokens in static fields for later service calls. There are two sign-in paths. In the
 * first, the relay's /connect answers with a redirect that is opened in a browser, and then
 * /getAccessToken is called. In the second, a random state goes into the sign-in page URL, and a
 * text file named after that state is polled until the tokens appear. The shared HttpClient is
 * created only by the disconnect or sign-in methods, then reused by refresh, token-exchange and
 * API calls, so one of those must have run first. Token objects blank their own strings when their
 * expiry times pass, through timers started by RunAt.
 */
using System;
using System.Collections.Generic;
using System.Net.Http;
using System.Net;
using System.Text;
using System.Text.Json;
using System.Threading.Tasks;
using System.Security.Cryptography.X509Certificates;
using System.Linq;


namespace LordeRia
{
    public static class accesPSC
    {
        /// <summary>
        /// Random number set by the browser sign-in paths; it is sent as the state query parameter
        /// and also names the return file that getTokensFromService polls.
        /// </summary>
        public static string StatePSC = "";

        /// <summary>
        /// The addresses of Pro Santé Connect's relay, of its sign-in pages and of the APIs reached
        /// through it: the [PSC] settings of the program's ini, by default the constants.
        /// </summary>
        static string relais { get { return structures_publiques_generales.parametre("PSC", "relais", "https://www.dalneria.example/PSCPython"); } }
        /// <summary>
        /// Base address of the sign-in pages; the return text files are polled under it too.
        /// </summary>
        static string pages { get { return structures_publiques_generales.parametre("PSC", "pages", "https://www.test.dalneria.example/PSC"); } }
        /// <summary>
        /// Reads any other [PSC] key, falling back to the caller's default, as AppelServiceAPIPSC
        /// and AppelServicePSC do for their test and production addresses.
        /// </summary>
        static string api(string cle, string defaut) { return structures_publiques_generales.parametre("PSC", cle, defaut); }

        /// <summary>
        /// Holds an access token and a refresh token as strings, plus optional decoded payload
        /// dictionaries. Depending on who fills it, the strings are whole dotted tokens
        /// (getTokensFromJson), only the payload segment (getTokensFromService), or a raw relay
        /// response (the sync wrappers).
        /// </summary>
        public class tokenPSC
        {
            public string AccessTokenPSCBase64 { get; set; }
            public Dictionary<string, string> DicAccessTokenPSC;
            public string RefreshTokenPSCBase64 { get; set; }
            public Dictionary<string, string> DicRefreshTokenPSC;
            private DateTime? _expirationRefreshToken;
            private DateTime? _expirationAccessToken;
            public DateTime? expirationRefreshToken
            {
                get
                {
                    return _expirationRefreshToken;
                }
                set
                {
                    _expirationRefreshToken = value;
                    if (value != null)
                    {
                        // A non-null expiry starts an unawaited timer that blanks the refresh
                        // strings at that time. RunAt throws for a past time, but that exception
                        // stays in the discarded task, so the setter does not throw and the value
                        // is kept. Each set starts another timer, and earlier ones still fire.
                        accesPSC.RunAt((DateTime)value, () => { RefreshTokenPSCBase64 = "";  DicRefreshTokenPSC = null; });
                    }
                }
            }

            public DateTime? expirationAccessToken
            {
                get
                {
                    return _expirationAccessToken;
                }
                set
                {
                    _expirationAccessToken = value;
                    if (value != null)
                    {
                        // Same timer scheme as above, clearing the access token string and its
                        // claims.
                        accesPSC.RunAt((DateTime)value, () => { AccessTokenPSCBase64 = ""; DicAccessTokenPSC = null;  });
                    }
                }
            }


        }
        /// <summary>
        /// Set to true when AuthentifierProSanteConnect gets a response containing session_state,
        /// and to false only after /disconnect returns 200; FermePSC checks it before
        /// disconnecting.
        /// </summary>
        public static bool connectePSC = false;

        /// <summary>
        /// Reads the numeric exp claim (Unix seconds) and converts it to local time. Returns null
        /// when exp is missing or not an integer; text that is not JSON makes Parse throw.
        /// </summary>
        public static DateTime? GetTokenExpirationJson(string accessTokenJson)
        {
            // accessTokenJson JSON est le payload après Base64Decode
            using (JsonDocument doc = JsonDocument.Parse(accessTokenJson))
            {
                if (doc.RootElement.TryGetProperty("exp", out JsonElement expEl) && expEl.TryGetInt64(out long expSeconds))
                {
                    DateTimeOffset dto = DateTimeOffset.FromUnixTimeSeconds(expSeconds);
                    return dto.LocalDateTime; // ou UtcDateTime selon besoin
                }
            }
            return null;
        }

        public static DateTime? GetTokenExpiration(string accessToken)
        {
            // A token has the form header.payload.signature and only the payload carries exp; with
            // fewer than two parts there is nothing to read, so the result is null.
            string[] parts = accessToken.Split('.');
            if (parts.Length < 2) return null;

            accessToken = Base64UrlDecode(parts[1]);
            return GetTokenExpirationJson(accessToken);
        }

        // Base64 URL-safe -> string
        static string Base64UrlDecode(string input)
        {
            // Maps the URL-safe alphabet back to standard Base64 and restores padding: a
            // 22-character segment (22 % 4 = 2) gets "==", a 23-character one gets "=". A
            // remainder of 1 gets nothing, and FromBase64String then throws.
            string s = input.Replace('-', '+').Replace('_', '/');
            switch (s.Length % 4)
            {
                case 2: s += "=="; break;
                case 3: s += "="; break;
            }
            byte[] bytes = Convert.FromBase64String(s);
            return Encoding.UTF8.GetString(bytes);
        }
        public static tokenPSC _tokenPrincipalPSC = null;
        public static tokenPSC _tokenTeleservicesPSC = null;

        /// <summary>
        /// Parses the relay's JSON answer and returns null when it has no access_token. When
        /// access_token is present, refresh_token must be present too, or the dictionary indexer
        /// throws. Only the whole token strings are stored; the claim dictionaries stay null.
        /// </summary>
        public static tokenPSC getTokensFromJson(string json)
        {
            Dictionary<string, string> dic = new Dictionary<string, string>();
            dic = mJsonUtil.decodeJSON(json);
            if (dic.ContainsKey("access_token") == true)
            {
                tokenPSC tok = new tokenPSC();
                tok.AccessTokenPSCBase64 = dic["access_token"];
                tok.RefreshTokenPSCBase64 = dic["refresh_token"];
                
                // Each whole token is split and decoded for its expiry; assigning it starts that
                // token's clearing timer.
                tok.expirationRefreshToken = accesPSC.GetTokenExpiration(tok.RefreshTokenPSCBase64);
                tok.expirationAccessToken = accesPSC.GetTokenExpiration(tok.AccessTokenPSCBase64);

                return tok;
            }
            return null;
        }

        /// <summary>
        /// Polls the text file at pages/returnPath.txt for up to 30 seconds. The file holds marker
        /// lines "acces token", an optional "id_token" and "refresh_token", each followed by CRLF
        /// and then the token. Only the payload segments and their decoded claims are kept.
        /// </summary>
        private static tokenPSC getTokensFromService(string returnPath)
        {
            int tmpSecondes = 30;
            DateTime tmpDebut;
            tokenPSC tokenTeleservicesPSC = null;
            bool ok = false;
            tmpDebut = System.DateTime.Now;
            // Any exception, such as the file not yet existing or a malformed body, resets the
            // result and retries at once with no pause until 30 seconds have passed.
            do
            {
                //  try access_token
                try
                {
                    // Sets the process-wide protocol to TLS 1.2 before each download attempt.
                    ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12; // Force TLS 1.2
                    using (WebClient wc = new WebClient())
                    {
                        byte[] ba = wc.DownloadData(pages + "/" + returnPath + ".txt");
                        string reponse = System.Text.Encoding.UTF8.GetString(ba);
                        const string ACCESS_TOKEN = "acces token\r\n";
                        const string ID_TOKEN = "id_token\r\n";
                        const string REFRESH_TOKEN = "refresh_token\r\n";
                        int pos_access_token;
                        int pos_id_token;
                        int pos_refresh_token;
                        string token;

                        pos_access_token = reponse.IndexOf(ACCESS_TOKEN);
                        if (pos_access_token < 0)
                        {
                            // Breaks out of the whole polling loop: a file that exists without the
                            // access marker ends the wait at once, and the method returns null.
                            break;
                        }
                        pos_id_token = reponse.IndexOf(ID_TOKEN);
                        pos_refresh_token = reponse.IndexOf(REFRESH_TOKEN);
                        tokenTeleservicesPSC = new tokenPSC();
                        token = "";
                        if (pos_id_token < 0)
                        {
                            // With no id_token section, the access token ends where the refresh
                            // marker begins.
                            pos_id_token = pos_refresh_token;
                        }
                        // The trailing CRLF stays in this substring, which does no harm because
                        // only segment [1] is used. For "acces
                        // token\r\nAAA.BBB.CCC\r\nrefresh_token\r\nDDD.EEE.FFF", the access text
                        // is "AAA.BBB.CCC\r\n" and its payload is "BBB".
                        string acceesTokenBase64 = reponse.Substring(pos_access_token + ACCESS_TOKEN.Length, pos_id_token - (pos_access_token + ACCESS_TOKEN.Length));

                        token = reponse.Substring(pos_refresh_token + REFRESH_TOKEN.Length);
                        string[] sToken;
                        string sJsonToken;
                        sToken = acceesTokenBase64.Split('.');
                        // Only the payload is stored, so the expiry below is read with
                        // GetTokenExpirationJson on the decoded payload rather than with
                        // GetTokenExpiration, which expects a dotted token.
                        tokenTeleservicesPSC.AccessTokenPSCBase64 = sToken[1];
                        sJsonToken = Base64UrlDecode(sToken[1]);
                        tokenTeleservicesPSC.DicAccessTokenPSC = mJsonUtil.decodeJSON(sJsonToken);

                        sToken = token.Split('.');
                        tokenTeleservicesPSC.RefreshTokenPSCBase64 = sToken[1];
                        sJsonToken = Base64UrlDecode(sToken[1]);
                        tokenTeleservicesPSC.DicRefreshTokenPSC = mJsonUtil.decodeJSON(sJsonToken);
                        tokenTeleservicesPSC.expirationAccessToken = GetTokenExpirationJson(Base64UrlDecode(tokenTeleservicesPSC.AccessTokenPSCBase64));
                        tokenTeleservicesPSC.expirationRefreshToken = GetTokenExpirationJson(Base64UrlDecode(tokenTeleservicesPSC.RefreshTokenPSCBase64));

                        ok = true;
                        break;
                    }
                }
                catch
                {
                    tokenTeleservicesPSC = null;
                }
                if (ok) break;
            } while ((System.DateTime.Now - tmpDebut).TotalSeconds <= tmpSecondes);
            return tokenTeleservicesPSC;
        }


        /// <summary>
        /// Shared by every relay call. They stay null until DeconnecterPSC or
        /// AuthentifierProSanteConnectAsync creates them.
        /// </summary>
        public static CookieContainer cookieContainer = null;
        public static HttpClientHandler handler = null;
        public static HttpClient client = null;

        /// <summary>
        /// Creates the shared client if needed, with a cookie jar holding one fixed cookie for two
        /// hosts, then posts the client id to /disconnect. The connected flag is cleared only on
        /// 200; the body is returned either way.
        /// </summary>
        public static async Task<string> DeconnecterPSC(string nationalId = "")
        {
            if (cookieContainer == null)
            {
                cookieContainer = new CookieContainer();
                // Ajouter un cookie manuellement
                var cookie = new System.Net.Cookie("name", "value");
                cookieContainer.Add(new Uri("https://test.dalneria.example"), cookie);
                cookieContainer.Add(new Uri("https://www.dalneria.example"), cookie);
                handler = new HttpClientHandler() { CookieContainer = cookieContainer };
                client = new HttpClient(handler);

            }
            string url = relais + "/disconnect";
            var request = new HttpRequestMessage(HttpMethod.Post, url);
            request.Headers.Add("accept", "application/json");
            var data = new Dictionary<string, string>();


            data.Add("clientId",getClientId(nationalId));
            string jsonData = JsonSerializer.Serialize(data);
            request.Content = new StringContent(jsonData, Encoding.UTF8, "application/json");
            var response = await client.SendAsync(request);
            string ret = await response.Content.ReadAsStringAsync();
            if (response.StatusCode == HttpStatusCode.OK)
            {
                connectePSC = false;
                
            }
            return ret;
        }

        /// <summary>
        /// Posts the client id chosen from nationalId and test to /refresh and returns the raw
        /// answer; the stored tokens are not updated.
        /// </summary>
        public static async Task<string> RefreshProSanteConnectAsync(string nationalId = "", string test = "")
        {
            string url = relais + "/refresh";
            var request = new HttpRequestMessage(HttpMethod.Post, url);
            request.Headers.Add("accept", "application/json");
            var data = new Dictionary<string, string>();


            data.Add("clientId",getClientId(nationalId, test));
            string jsonData = JsonSerializer.Serialize(data);
            request.Content = new StringContent(jsonData, Encoding.UTF8, "application/json");
            var response = await client.SendAsync(request);
            return await response.Content.ReadAsStringAsync();
        }

       /// <summary>
       /// An id starting with "899" forces the test client id, whatever test says. For example,
       /// "899700123" gives the test id, while "10001234" with test "" gives the production id.
       /// nationalId must not be null.
       /// </summary>
       public static string getClientId(string nationalId, string test="")
        {
            if (nationalId.Length >0)
            {
                if (nationalId.Substring(0, 3) == "899")
                {
                    test = "1";
                }
            }
            if (test == "1")
            {
                return "<PSC_CLIENT_ID_TEST>";
            }
            else
            {
                return "<PSC_CLIENT_ID>";
            }
        }

        /// <summary>
        /// Rebuilds the cookie container, handler and client on every call, so a later disconnect
        /// reuses these objects.
        /// </summary>
        public static async Task<string> AuthentifierProSanteConnectAsync(string bindingMessage = "99", string channel = "MOBILE", string nationalId="", string test = "")
        {
            try
            {

                cookieContainer = new CookieContainer();
                // Ajouter un cookie manuellement
                var cookie = new System.Net.Cookie("name", "value");
                cookieContainer.Add(new Uri("https://test.dalneria.example"), cookie);
                cookieContainer.Add(new Uri("https://www.dalneria.example"), cookie);
                handler = new HttpClientHandler() { CookieContainer = cookieContainer };



                // Accepts a certificate without policy errors. With errors, it accepts only the
                // certificate whose thumbprint equals the fixed value; any other is logged and
                // rejected.
                handler.ServerCertificateCustomValidationCallback = (message, cert, chain, errors) =>
                {
                    if (errors != System.Net.Security.SslPolicyErrors.None)
                    {
                        // Vérifie ton thumbprint connu
                        if (cert.Thumbprint.Equals("67689922FC5D7D3438BCFD1445DD603F3B53BA98", StringComparison.OrdinalIgnoreCase))
                            return true;

                        Console.WriteLine($"Erreur de certificat : {errors}");
                        return false;
                    }
                    return true;
                };

                client = new HttpClient(handler);
                string url = relais + "/connect";
                var request = new HttpRequestMessage(HttpMethod.Post, url);
                request.Headers.Add("accept", "application/json");
                var data = new Dictionary<string, string>();


                data.Add("nationalId", nationalId);
                // Pads short values to two digits, so "5" becomes "05"; longer values are
                // unchanged.
                bindingMessage = bindingMessage.PadLeft(2, '0');
                data.Add("bindingMessage", bindingMessage);
                data.Add("clientId",getClientId(nationalId,test));
                data.Add("channel", channel);

                string jsonData = JsonSerializer.Serialize(data);
                request.Content = new StringContent(jsonData, Encoding.UTF8, "application/json");
                var response = await client.SendAsync(request);
                string ret = await response.Content.ReadAsStringAsync();
                // A 302 Found answer carries JSON with redirect_url, which means a browser step is
                // needed; any other status returns the body as is.
                if (response.StatusCode == HttpStatusCode.Found)
                {
                    var dic = mJsonUtil.decodeJSON(ret);
                    string sUrl = dic["redirect_url"];
                    // An absolute URL is normalised; anything else is escaped as a whole before it
                    // is passed on the command line.
                    if (Uri.TryCreate(sUrl, UriKind.Absolute, out Uri redirectUri))
                    {
                        sUrl = redirectUri.AbsoluteUri;
                    }
                    else
                    {
                        sUrl = Uri.EscapeDataString(sUrl ?? "");
                    }
                    // Uses the first browser path if it exists, otherwise the second, which is not
                    // checked.
                    string sExeEdge = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) + @"/Microsoft/Edge/Application/msedge.exe";
                    if (System.IO.File.Exists(sExeEdge) == false)
                    {
                        sExeEdge = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) + @"/Internet Explorer/iexplore.exe";
                    }

                    System.Diagnostics.Process proc;
                    proc = new System.Diagnostics.Process();
                    proc.StartInfo.FileName = sExeEdge;
                    proc.EnableRaisingEvents = true;

                    System.Diagnostics.Process.Start(sExeEdge, "-nomerge " + sUrl + " --new-window -new-window --enable-features=msAllowNoMergeIEMode");
                    // Waits three seconds, then makes a single blocking call to /getAccessToken;
                    // that answer becomes the method's return value.
                    System.Threading.Thread.Sleep(3000);
                    ret = System.Threading.Tasks.Task.Run(() => GetAccessTokenAsync()).Result;
                }
                return ret;
            }
            catch (Exception ex)
            {
                // Windows Forms' message box: the sign-in also runs where WPF is not (Mono).
                System.Windows.Forms.MessageBox.Show(ex.Message);
                // An empty result tells AuthentifierProSanteConnect there is nothing to record.
                return "";
            }
        }

        /// <summary>
        /// Posts the empty JSON object {} through the shared client, which carries the cookie
        /// container filled during sign-in.
        /// </summary>
        public static async Task<string> GetAccessTokenAsync()
        {
            string url = relais + "/getAccessToken";
            var request = new HttpRequestMessage(HttpMethod.Post, url);
            request.Headers.Add("accept", "application/json");
            var data = new Dictionary<string, string>();
            string jsonData = JsonSerializer.Serialize(data);
            request.Content = new StringContent(jsonData, Encoding.UTF8, "application/json");
            var response = await client.SendAsync(request);
            return await response.Content.ReadAsStringAsync();
        }

        /// <summary>
        /// Throws when the target is now or past, otherwise waits and then runs the action.
        /// Task.Delay rejects delays longer than Int32.MaxValue milliseconds, about 24.8 days.
        /// </summary>
        public static async Task RunAt(DateTime targetTime, Action action)
        {
            DateTime now = DateTime.Now;
            if (targetTime <= now)
                throw new ArgumentException("La date doit être dans le futur.");

            var delay = targetTime - now;
            await Task.Delay(delay);

            action.Invoke();
        }

        /// <summary>
        /// Reduces four random bytes, read as a uint, modulo maxValue, giving 0 to maxValue − 1;
        /// 99999999 yields 0 to 99999998. A maxValue of 0 would divide by zero.
        /// </summary>
        private static int SecureRandomNext(int maxValue)
        {
            byte[] buffer = new byte[4];
            using (var rng = new System.Security.Cryptography.RNGCryptoServiceProvider())
            {
                rng.GetBytes(buffer);
            }
            return (int)(BitConverter.ToUInt32(buffer, 0) % (uint)maxValue);
        }

        //=====================================================

        /// <summary>
        /// Ouvre la page d'authentification PSC dans le navigateur
        /// et récupère les tokens renvoyés par l'authorization server PSC
        /// </summary>
        //  test : test=1 Ixranix en test
        //=====================================================
        public static void AuthentifierProSanteConnectSansCIBA(string bindingMessage = "99", string test = "")
        {
            // PadLeft(2, '0') only affects one-digit draws, such as 7 becoming "07".
            StatePSC = SecureRandomNext(99999999).ToString().PadLeft(2, '0');
            string url = "test=" + Uri.EscapeDataString(test ?? "");
            // The logiciel parameter depends on the application name.
            if (structures_publiques_generales.nomApplication == "TELTAREX")
            {
                url = "logiciel=teltarex&" + url;
            }
            else
            {
                url = "logiciel=ixranix&" + url;
            }
            url = pages + "/index.html?" + url + "&state=" + StatePSC;
            string sExeEdge = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) + @"/Microsoft/Edge/Application/msedge.exe";
            if (System.IO.File.Exists(sExeEdge) == false)
            {
                sExeEdge = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) + @"/Internet Explorer/iexplore.exe";
            }
            System.Diagnostics.Process proc;
            proc = new System.Diagnostics.Process();
            proc.StartInfo.FileName = sExeEdge;
            proc.EnableRaisingEvents = true;

            System.Diagnostics.Process.Start(sExeEdge, "-nomerge " + url + " --new-window -new-window --enable-features=msAllowNoMergeIEMode");
            // Blocks for up to 30 seconds; the principal token becomes null if no return file with
            // tokens appears.
            _tokenPrincipalPSC = getTokensFromService("EndPointRetour/" + StatePSC);
        }


        /// <summary>
        /// PSC complet
        /// </summary>
        //  test : test=1 Ixranix en test
        //=====================================================
        public static void AuthentifierProSanteConnect(string bindingMessage = "99", string channel = "MOBILE", string nationalId="", string test = "")
        {
            // An empty test becomes "0", which getClientId treats as production unless the id
            // starts with "899".
            if (string.IsNullOrEmpty(test))
            {
                test = "0";
            }

            string ret;
            // Disconnects first, which also creates the shared client when needed; its answer is
            // discarded. Both calls block the caller.
            ret = System.Threading.Tasks.Task.Run(() => DeconnecterPSC(nationalId)).Result;
            ret = System.Threading.Tasks.Task.Run(() => AuthentifierProSanteConnectAsync(bindingMessage, channel,nationalId, test)).Result;

            if (ret.Length > 0)
            {
                // An answer with session_state only marks the session as connected. Any other
                // non-empty answer is parsed for tokens, leaving the principal token null when no
                // access_token is found.
                if (ret.Contains("session_state"))
                {
                    connectePSC = true;
                }
                else
                {
                    _tokenPrincipalPSC = getTokensFromJson(ret);
                }

            }
        }



        /// <summary>
        /// Blocks until the relay answers, then replaces the teleservice token with a new object
        /// whose access string is the raw response body. Returns true whenever no exception
        /// escapes; a failed call surfaces from Wait as an AggregateException.
        /// </summary>
        public static bool AppelServeurPSCAPI_sync(string requete, string cheminServeur, string endpoint, string test = "")
        {
            var tache = Task.Run(() => AppelServeurAPIPSC(requete, cheminServeur, endpoint, test));
            tache.Wait();
            _tokenTeleservicesPSC = new tokenPSC();
            _tokenTeleservicesPSC.AccessTokenPSCBase64 = tache.Result;
            return true;
        }
        /// <summary>
        /// accès à une API via PSC Auth2exchange (plugin-management)
        /// </summary>
        ///  
        /// <param name="requete">requete XML à soumettre à l'API</param>
        /// <param name="cheminServeur">ur de l'API (ex https://qualiflps-services-ps-tlsm.ameli.fr/lps)</param>
        /// <param name="test">test = 1 si en test</param>
        ///  
        /// 
        /// <returns></returns>

        public static async Task<string> AppelServeurAPIPSC(string requete, string cheminServeur, string endpoint, string test = "")
        {
            // Posts the target URL, the XML request and the SOAP action to /requeteAPI. A clientId
            // field is added only when test is "1".
            var request = new HttpRequestMessage(HttpMethod.Post, relais + "/requeteAPI");
            request.Headers.Add("accept", "application/json");
            var data = new Dictionary<string, string>();
            data.Add("url", cheminServeur);
            data.Add("requete", requete);

            data.Add("soapaction", endpoint);
            if (test == "1")
            {
                data.Add("clientId", "<EDC_CLIENT_ID_TEST>");
            }
            string jsonData = JsonSerializer.Serialize(data);
            request.Content = new StringContent(jsonData, Encoding.UTF8, "application/json");
            var response = await client.SendAsync(request);
            return await response.Content.ReadAsStringAsync();
        }




        /// <summary>
        /// accès à un serveur protégé par PSC
        /// </summary>
        ///  
        /// <param name="cheminServeur">ur du serveur</param>
        /// <param name="test">test = 1 si en test</param>
        ///  
        /// 
        /// <returns></returns>
        public static bool AppelServeurPSC_sync(string cheminServeur, string test = "")
        {
            // Same blocking pattern as AppelServeurPSCAPI_sync, around the token exchange.
            var tache = Task.Run(() => AppelServeurPSC2(cheminServeur, test));
            tache.Wait();
            _tokenTeleservicesPSC = new tokenPSC();
            _tokenTeleservicesPSC.AccessTokenPSCBase64 = tache.Result;
            return true;
        }


        public static async Task<string> AppelServeurPSC2(string cheminServeur, string test = "")
        {
            // Posts the target URL to /exchangeToken, adding the test clientId only when test is
            // "1".
            var request = new HttpRequestMessage(HttpMethod.Post, relais + "/exchangeToken");
            request.Headers.Add("accept", "application/json");
            var data = new Dictionary<string, string>();
            data.Add("url", cheminServeur);
            if (test == "1")
            {
                data.Add("clientId", "<EDC_CLIENT_ID_TEST>");
            }
            string jsonData = JsonSerializer.Serialize(data);
            request.Content = new StringContent(jsonData, Encoding.UTF8, "application/json");
            var response = await client.SendAsync(request);
            return await response.Content.ReadAsStringAsync();
        }

        /// <summary>
        /// Browser path for a protected server: the principal access token goes into the query
        /// string, so _tokenPrincipalPSC must be non-null. Returns false when 30 seconds of polling
        /// yield no tokens.
        /// </summary>
        public static bool AppelServeurPSC(string cheminServeur, string test = "")
        {
            if (string.IsNullOrEmpty(test))
            {
                test = "0";
            }

            // Unlike the sign-in path, the state is not padded here.
            StatePSC = SecureRandomNext(99999999).ToString();
            string url = "test=" + Uri.EscapeDataString(test);
            if (structures_publiques_generales.nomApplication == "TELTAREX")
            {
                url = "logiciel=teltarex&" + url;
            }
            else
            {
                url = "logiciel=ixranix&" + url;
            }

            url = url + "&cheminServeur=" + Uri.EscapeDataString(cheminServeur ?? "");
            url = url + "&token=" + Uri.EscapeDataString(_tokenPrincipalPSC.AccessTokenPSCBase64 ?? "");
            url += "&scope=all";
            url = pages + "/EndPointRetourApplication/index.php?" + url + "&state=" + StatePSC;
            string sExeEdge = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) + @"/Microsoft/Edge/Application/msedge.exe";
            if (System.IO.File.Exists(sExeEdge) == false)
            {
                sExeEdge = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) + @"/Internet Explorer/iexplore.exe";
            }
            System.Diagnostics.Process proc;
            proc = new System.Diagnostics.Process();
            proc.StartInfo.FileName = sExeEdge;
            proc.EnableRaisingEvents = true;

            System.Diagnostics.Process.Start(sExeEdge, "-nomerge " + url + " --new-window -new-window --enable-features=msAllowNoMergeIEMode");
            _tokenTeleservicesPSC = getTokensFromService("EndPointRetourApplication/" + StatePSC);
            if (_tokenTeleservicesPSC == null)
            {
                return false;
            }

            return true;
        }



        /// <summary>
        /// accès à une API via PSC
        /// </summary>
        ///  
        /// <param name="requete">requete XML à soumettre à l'API</param>
        /// <param name="endpoint">END Point de l'API (ex document-management/manager-session/1.0/document-management-manager-session-port)</param>
        /// <param name="test">test = 1 si en test</param>
        ///  
        /// 
        /// <returns></returns>
        public static bool AppelServiceAPIPSC(string requete, string endpoint, string test = "")
        {
            if (string.IsNullOrEmpty(test))
            {
                test = "0";
            }

            // Chooses the API base from the [PSC] apiTest or api setting, according to test.
            string cheminServeur = "";
            if (test == "1")
            {
                cheminServeur = api("apiTest", "https://qualiflps-services-ps-tlsm.ameli.fr/lps");
            }
            else
            {
                cheminServeur = api("api", "https://services-ps-tlsm.ameli.fr/lps");
            }
            return AppelServeurPSCAPI_sync(requete, cheminServeur, endpoint, test);
        }

        /// <summary>
        /// acces au token-exchange (echange de token) d'une API via PSC
        /// </summary>
        ///  
        /// <param name="test">test = 1 si en test</param>
        ///  
        ///
        /// <returns></returns>
        public static bool AppelServicePSC(string test = "")
        {
            if (string.IsNullOrEmpty(test))
            {
                test = "0";
            }
            // Chooses the token-exchange address from the [PSC] echangeTest or echange setting,
            // according to test.
            string cheminServeur = "";
            if (test == "1")
            {
                cheminServeur = api("echangeTest", "https://qualiflps-services-ps-tlsm.ameli.fr/token-exchange");
            }
            else
            {
                cheminServeur = api("echange", "https://services-ps-tlsm.ameli.fr/token-exchange");
            }
            return AppelServeurPSC_sync(cheminServeur, test);
        }

 
        /// <summary>
        /// Hand-written Base64 decoder that strips whitespace and turns each four-character group
        /// into up to three characters. Each byte is appended as a char, not decoded as UTF-8. For
        /// "TWE=", the values 19, 22 and 4 plus one '=' give two bytes, so the result is "Ma".
        /// </summary>
        public static string Base64Decode(string base64String, bool ignoreErrors = false)
        {
            StringBuilder decodedString = new StringBuilder();

            try
            {
                base64String = base64String.Replace("\r", "").Replace("\n", "").Replace("\t", "").Replace(" ", "");

                // With ignoreErrors, a short last group reads past the end; the resulting
                // exception is caught and the text decoded so far is returned.
                if (base64String.Length % 4 != 0 && !ignoreErrors)
                {
                    throw new FormatException("La chaîne d'entrée n'est pas une chaîne Base64 valide.");
                }

                int paddingCount = 0;
                for (int i = 0; i < base64String.Length; i += 4)
                {
                    paddingCount = 3;
                    int temp = 0;

                    for (int j = 0; j < 4; j++)
                    {
                        char currentChar = base64String[i + j];

                        if (currentChar == '=')
                        {
                            // Each '=' reduces the byte count and still shifts, so the group stays
                            // aligned to 24 bits.
                            paddingCount--;
                            temp <<= 6;
                        }
                        else
                        {
                            int index = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789+/".IndexOf(currentChar);

                            if (index == -1)
                            {
                                throw new FormatException("Caractère invalide dans la chaîne Base64.");
                            }

                            temp = (temp << 6) | index;
                        }
                    }

                    // Takes bytes from bits 16, 8 and 0 in that order, stopping once paddingCount
                    // runs out.
                    for (int j = 16; j >= 0; j -= 8)
                    {
                        if (paddingCount > 0)
                        {
                            byte currentByte = (byte)((temp >> j) & 0xFF);
                            decodedString.Append((char)currentByte);
                            paddingCount--;
                        }
                    }
                }
                return decodedString.ToString();
            }
            catch (Exception ex)
            {
                if (ignoreErrors)
                {
                    return decodedString.ToString();
                }
                else
                {
                    // Without ignoreErrors, any failure is written to the console and an empty
                    // string is returned.
                    Console.WriteLine("Erreur : " + ex.Message);
                    return string.Empty;
                }
            }
        }


        /// <summary>
        /// Disconnects only when the session is flagged as connected, blocking the caller; the
        /// answer is discarded.
        /// </summary>
        public static void FermePSC(string nationalId)
        {
            if (connectePSC)
            {
                 _ = System.Threading.Tasks.Task.Run(() => DeconnecterPSC(nationalId)).Result;
            }

        }
    }

}
