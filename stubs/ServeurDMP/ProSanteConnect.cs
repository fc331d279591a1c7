// Stand-in for Pro Santé Connect's sign-in relay, as 003's accesPSC calls it (/PSCPython/...: connect,
// getAccessToken, refresh, disconnect, exchangeToken, requeteAPI; /PSC/...: the tokens of a browser
// sign-in by its state). A sign-in service is not rebuilt: every sign-in is accepted at once, as if the
// professional had approved it, and gives unsigned tokens (JWT without signature) naming the national
// identifier asked, valid one hour. requeteAPI hands the SOAP request on to the address it names.
using System;
using System.IO;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;

namespace ServeurDMP
{
    public class ProSanteConnect
    {
        static string Base64Url(string texte)
        {
            return Convert.ToBase64String(Encoding.UTF8.GetBytes(texte)).TrimEnd('=').Replace('+', '-').Replace('/', '_');
        }

        static string Jeton(string identifiant, string type)
        {
            long maintenant = DateTimeOffset.UtcNow.ToUnixTimeSeconds();
            return Base64Url("{\"alg\":\"none\",\"typ\":\"JWT\"}") + "." + Base64Url("{\"typ\":\"" + type + "\",\"sub\":\"" + identifiant
                + "\",\"SubjectNameID\":\"" + identifiant + "\",\"iat\":" + maintenant + ",\"exp\":" + (maintenant + 3600) + "}") + ".";
        }

        static string Champ(string json, string nom)
        {
            Match m = Regex.Match(json ?? "", "\"" + nom + "\"\\s*:\\s*\"((?:[^\"\\\\]|\\\\.)*)\"");
            return m.Success ? Regex.Unescape(m.Groups[1].Value) : "";
        }

        static string Jetons(string identifiant)
        {
            return "{\"access_token\":\"" + Jeton(identifiant, "Bearer") + "\",\"expires_in\":3600,\"refresh_expires_in\":3600,\"refresh_token\":\""
                + Jeton(identifiant, "Refresh") + "\",\"token_type\":\"Bearer\",\"id_token\":\"" + Jeton(identifiant, "ID") + "\",\"session_state\":\""
                + Guid.NewGuid() + "\",\"scope\":\"openid\"}";
        }

        /// <summary>Answers a request of the relay; gives its HTTP status.</summary>
        public int Traiter(string methode, string chemin, string corps, out string reponse, out string type)
        {
            type = "application/json";
            string identifiant = Champ(corps, "nationalId");
            switch (chemin.Split('?')[0])
            {
                case "/PSCPython/connect":
                case "/PSCPython/getAccessToken":
                case "/PSCPython/refresh":
                case "/PSCPython/exchangeToken":
                    reponse = Jetons(identifiant);
                    return 200;
                case "/PSCPython/disconnect":
                    reponse = "{}";
                    return 200;
                case "/PSCPython/requeteAPI":
                    try
                    {
                        HttpWebRequest api = (HttpWebRequest)WebRequest.Create(Champ(corps, "url"));
                        api.Method = "POST";
                        api.ContentType = "text/xml; charset=utf-8";
                        api.Headers["SOAPAction"] = Champ(corps, "soapaction");
                        byte[] requete = Encoding.UTF8.GetBytes(Champ(corps, "requete"));
                        using (Stream s = api.GetRequestStream()) s.Write(requete, 0, requete.Length);
                        using (WebResponse r = api.GetResponse())
                        using (StreamReader lecteur = new StreamReader(r.GetResponseStream()))
                            reponse = lecteur.ReadToEnd();
                        type = "text/xml; charset=utf-8";
                        return 200;
                    }
                    catch (WebException e)
                    {
                        reponse = "{\"error\":\"" + e.Message.Replace("\"", "'") + "\"}";
                        return 500;
                    }
            }
            if (methode == "GET" && chemin.StartsWith("/PSC/") && chemin.EndsWith(".txt"))
            {
                type = "text/plain; charset=utf-8";
                reponse = "acces token\r\n" + Jeton("", "Bearer") + "\r\nid_token\r\n" + Jeton("", "ID") + "\r\nrefresh_token\r\n" + Jeton("", "Refresh");
                return 200;
            }
            type = "text/plain";
            reponse = "";
            return 404;
        }
    }
}
