// Stand-in de la passerelle de messagerie de l'assureur, que l'on ne peut pas avoir ici.
//   SMTP (SmtpServer) : reçoit les fichiers de lots que TransCAM envoie (SMTPUtil.envoyerSMTP) et
//   ses rapports de réclamation (RapportDeReclamation), les déchiffre avec la clé de l'assureur
//   (CMS, certificats amo_pj.vn.cer des lots et cesi_pj.test.cer des rapports), les décompresse
//   (gzip) et les lit (entête « HDR; », une ligne « L… » par lot, fin « FIN; », voir
//   stubs/native/fisisv32_lots.c) ; chaque lot reçoit un ARL calculé de ce qu'il contient (accepté,
//   ou refusé avec son motif) et ses factures acceptées un RSP (paiement de leur part AMO).
//   Il tient aussi lieu du serveur de messagerie du praticien : un message qui ne porte aucun fichier
//   (un courrier, telle la réponse de la messagerie sécurisée, FrmMail) va tel quel dans la boîte de
//   chacun de ses destinataires.
//   POP3 (Pop3.cs) : ARL et RSP attendent dans la boîte de l'adresse qui a envoyé le lot, que
//   TransCAM relève (PopInterface) ; l'utilisateur POP3 est cette adresse.
// Options : --smtp PORT (2525), --pop3 PORT (1110), --dossier DOSSIER des boîtes (boites à côté du
// programme), --cps CERTIFICAT de la CPS qui signe (cps-certificat.pem), --opposition N°,N°…
// (n° de PS en opposition : leurs lots sont refusés, code 3002).
using System.Buffers;
using System.IO.Compression;
using System.Security.Cryptography;
using System.Security.Cryptography.Pkcs;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using MimeKit;
using SmtpServer;
using SmtpServer.Protocol;
using SmtpServer.Storage;

namespace Assureur;

public static class Program
{
    public static async Task Main(string[] args)
    {
        string Option(string nom, string defaut)
        {
            int i = Array.IndexOf(args, "--" + nom);
            return i >= 0 && i + 1 < args.Length ? args[i + 1] : defaut;
        }
        string ici = AppContext.BaseDirectory;
        var caisse = new Caisse(
            Option("dossier", Path.Combine(ici, "boites")),
            new X509Certificate2Collection(new[] { "amo_pj.vn.cer", "cesi_pj.test.cer" }.Select(c =>
                X509Certificate2.CreateFromPemFile(Path.Combine(ici, c), Path.Combine(ici, "assureur-cle.pem"))).ToArray()),
            X509Certificate2.CreateFromPem(File.ReadAllText(Option("cps", Path.Combine(ici, "cps-certificat.pem")))),
            Option("opposition", "").Split(',', StringSplitOptions.RemoveEmptyEntries));
        int portSmtp = int.Parse(Option("smtp", "2525")), portPop = int.Parse(Option("pop3", "1110"));
        var options = new SmtpServerOptionsBuilder().ServerName("assureur").Port(portSmtp).Build();
        var services = new SmtpServer.ComponentModel.ServiceProvider();
        services.Add(new Depot(caisse));
        var smtp = new SmtpServer.SmtpServer(options, services).StartAsync(CancellationToken.None);
        var pop = new Pop3(caisse.Dossier, portPop).Servir();
        Console.WriteLine($"Assureur : SMTP {portSmtp}, POP3 {portPop}, boîtes {caisse.Dossier}");
        await Task.WhenAny(smtp, pop);
        await Task.WhenAll(smtp, pop);
    }
}

/// <summary>Le message SMTP reçu : son fichier chiffré va à la caisse, un courrier sans fichier à ses destinataires.</summary>
class Depot(Caisse caisse) : MessageStore
{
    public override Task<SmtpResponse> SaveAsync(ISessionContext context, IMessageTransaction transaction,
        ReadOnlySequence<byte> buffer, CancellationToken cancellationToken)
    {
        var message = MimeMessage.Load(new MemoryStream(buffer.ToArray()));
        var fichier = message.BodyParts.OfType<MimePart>().FirstOrDefault(p => p is not TextPart);
        if (fichier == null)
        {
            caisse.Distribuer(transaction.To.Select(d => d.User + "@" + d.Host), message);
            return Task.FromResult(SmtpResponse.Ok);
        }
        using var contenu = new MemoryStream();
        fichier.Content.DecodeTo(contenu);
        string expediteur = transaction.From.User + "@" + transaction.From.Host;
        try
        {
            caisse.Recevoir(expediteur, contenu.ToArray());
            return Task.FromResult(SmtpResponse.Ok);
        }
        catch (Exception e)
        {
            Console.WriteLine("Fichier illisible de " + expediteur + " : " + e.Message);
            return Task.FromResult(new SmtpResponse(SmtpReplyCode.TransactionFailed, "fichier indechiffrable"));
        }
    }
}

/// <summary>La caisse : lit le fichier, juge chaque lot et dépose ARL et RSP dans la boîte de l'expéditeur.</summary>
class Caisse(string dossier, X509Certificate2Collection certificats, X509Certificate2 cps, string[] opposition)
{
    public string Dossier { get; } = Path.GetFullPath(dossier);
    readonly object verrou = new();
    int compteur;

    public void Recevoir(string expediteur, byte[] chiffre)
    {
        var cms = new EnvelopedCms();
        cms.Decode(chiffre);
        cms.Decrypt(certificats);
        byte[] donnees = cms.ContentInfo.Content;
        bool gzip = donnees.Length > 2 && donnees[0] == 0x1f && donnees[1] == 0x8b;
        if (gzip)
        {
            using var gz = new GZipStream(new MemoryStream(donnees), CompressionMode.Decompress);
            using var clair = new MemoryStream();
            gz.CopyTo(clair);
            donnees = clair.ToArray();
        }
        var lignes = Encoding.UTF8.GetString(donnees).Split('\n').Select(l => l.TrimEnd('\r')).Where(l => l.Length > 0).ToList();
        string[] entete = lignes.FirstOrDefault(l => l.StartsWith("HDR;"))?.Split(';');
        string[] fin = lignes.FirstOrDefault(l => l.StartsWith("FIN;"))?.Split(';');
        var lots = lignes.Where(l => l.StartsWith('L')).ToList();
        // L'entête dit combien de lots et de caractères de lots (sauts de ligne compris) le fichier tient
        // (recupererStatistiquesLots).
        string motifFichier = entete == null || entete.Length < 12 || fin == null ? "Entête ou fin de fichier absente"
            : entete[4] != lots.Count.ToString() || entete[5] != lots.Sum(l => l.Length + 1).ToString() || fin[1] != entete[4]
                ? $"Le fichier tient {lots.Count} lot(s) de {lots.Sum(l => l.Length + 1)} caractères, son entête en annonce {entete[4]} de {entete[5]}" : null;
        if (lots.Count == 0)
            Console.WriteLine($"Fichier sans lot de {expediteur} ({(gzip ? "gzip, " : "")}{donnees.Length} octets) : {string.Join(" ", lignes.Take(2))}");
        foreach (var ligne in lots)
            Juger(expediteur, ligne, motifFichier, entete != null && entete.Length > 8 ? entete[8] : "");
    }

    /// <summary>Groupes « type&lt;#F&gt;champ&lt;#F&gt;… », un par ligne.</summary>
    static List<string[]> Groupes(string texte) => texte.Split('\n', StringSplitOptions.RemoveEmptyEntries)
        .Select(l => l.Split("<#F>")).ToList();

    static string Champ(string[] groupe, int i) => groupe != null && i + 1 < groupe.Length ? groupe[i + 1] : "";

    bool Signe(string texte, string signature)
    {
        try
        {
            return cps.GetRSAPublicKey().VerifyData(Encoding.UTF8.GetBytes(texte), Convert.FromBase64String(signature),
                HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1);
        }
        catch (FormatException) { return false; }
    }

    void Juger(string expediteur, string ligne, string motifFichier, string destinataire)
    {
        string[] parties = ligne.Substring(1).Split('.');
        string texte = "";
        try { texte = Encoding.UTF8.GetString(Convert.FromBase64String(parties[0])); } catch (FormatException) { }
        var groupes = Groupes(texte);
        string[] ps = groupes.FirstOrDefault(g => g[0] == "000007"), lot = groupes.FirstOrDefault(g => g[0] == "000008"),
            critere = groupes.FirstOrDefault(g => g[0] == "000006");
        var factures = groupes.Where(g => int.TryParse(g[0], out int t) && t >= 150 && t <= 162).ToList();
        string premiere = factures.Count > 0 ? Champ(factures[0], 1) : "000000000";
        DateTime.TryParseExact(Champ(lot, 7).PadRight(12, '0').Substring(0, 8), "yyyyMMdd", null, System.Globalization.DateTimeStyles.None, out DateTime dateLot);
        (string code, string libelle) = ("", "Lot accepté");
        if (motifFichier != null)
            (code, libelle) = ("2001", "000000000 " + motifFichier);
        else if (parties.Length != 2 || lot == null || !Signe(texte, parties[1]))
            (code, libelle) = ("2002", "000000000 Lot non signé par la CPS du praticien");
        else if (Champ(lot, 10) != factures.Count.ToString())
            (code, libelle) = ("2004", "000000000 Le lot tient " + factures.Count + " facture(s) et en annonce " + Champ(lot, 10));
        else if (dateLot < DateTime.Today.AddDays(-90))
            (code, libelle) = ("5001", "000000000 Lot créé depuis plus de 90 jours");
        else if (dateLot > DateTime.Today.AddDays(2))
            (code, libelle) = ("5002", "000000000 Lot postdaté de plus de 2 jours");
        else if (opposition.Contains(Champ(ps, 0)) || opposition.Contains(Champ(ps, 0) + Champ(ps, 1)))
            (code, libelle) = ("3002", premiere + " CPS en opposition");
        else
            foreach (var f in factures)
            {
                string facture = "";
                try { facture = Encoding.UTF8.GetString(Convert.FromBase64String(Champ(f, 5))); } catch (FormatException) { }
                if (!Signe(facture, Champ(f, 6)))
                    (code, libelle) = ("2501", Champ(f, 1) + " FSE dont la signature est fausse");
                else if (!string.Equals(Champ(f, 0), Champ(critere, 0), StringComparison.OrdinalIgnoreCase))
                    (code, libelle) = ("1002", Champ(f, 1) + " FSE d'un autre critère de regroupement que son lot");
                if (code != "") break;
            }
        string maintenant = DateTime.Now.ToString("yyyyMMddHHmm"), emetteur = Champ(lot, 6), noLot = Champ(lot, 9);
        string arl = string.Join(";", "ARL", noLot, maintenant, "1", emetteur, destinataire, noLot, maintenant,
            code == "" ? "A" : "R", code, libelle) + "\r\n";
        Console.WriteLine($"Lot {noLot} de {expediteur} : {(code == "" ? "accepté" : "refusé " + code + " " + libelle)}");
        var pieces = new List<(string, string)> { ("ARL", arl) };
        if (code == "")
            pieces.Add(("RSP", Rsp(emetteur, Champ(ps, 0), noLot, factures)));
        Deposer(expediteur, emetteur, destinataire, pieces);
    }

    /// <summary>
    /// Le retour de paiement (enregistrements séparés par « @ », tels que RSP.trtetiq les lit) : pour
    /// chaque facture, son numéro (100) et une ligne 210 qui paie sa part AMO ; le virement (071) est daté du jour,
    /// le destinataire (040) est le n° de facturation du praticien.
    /// </summary>
    static string Rsp(string emetteur, string praticien, string noLot, List<string[]> factures)
    {
        // Un enregistrement dont la valeur commence à la position (1 en tête) donnée.
        static StringBuilder EnColonne(StringBuilder s, int position, string valeur) => s.Append(' ', Math.Max(0, position - 1 - s.Length)).Append(valeur);
        var r = new StringBuilder();
        r.Append(EnColonne(EnColonne(new StringBuilder("000OT" + emetteur.PadRight(14)[..14]), 62, "580"), 70, "U")).Append('@')
            .Append("040  ").Append(praticien).Append('@')
            .Append("08000").Append(noLot).Append('@').Append("081  01").Append('@')
            .Append("071  ").Append(DateTime.Today.ToString("ddMMyy")).Append('@');
        long total = 0;
        foreach (var f in factures)
        {
            string date = Champ(f, 2).PadRight(8, '0');
            string jjmmaa = date.Substring(6, 2) + date.Substring(4, 2) + date.Substring(2, 2);
            long amo = long.TryParse(Champ(f, 3), out long m) ? m : 0, depense = long.TryParse(Champ(f, 4), out long d) ? d : 0;
            total += amo;
            var l = EnColonne(new StringBuilder("210"), 16, jjmmaa + jjmmaa + jjmmaa);
            EnColonne(l, 53, amo.ToString("00000000") + "P");
            EnColonne(l, 78, depense.ToString("00000000") + " ");
            EnColonne(l, 88, "000" + "00000000" + "000" + "00000000" + "00000000");
            r.Append("10000").Append(Champ(f, 1)).Append('@').Append(l).Append('@');
        }
        return r.Append(EnColonne(new StringBuilder("99003"), 31, total.ToString("00000000000") + "P")).Append("@99900@").ToString();
    }

    /// <summary>
    /// Le message de retour, ses pièces compressées (« ARL/Z », « RSP/Z »), dans la boîte de l'adresse.
    /// Leur texte est en ISO-8859-1, un octet par caractère, comme TransCAM les lit (InputString).
    /// </summary>
    void Deposer(string adresse, string emetteur, string destinataire, List<(string type, string texte)> pieces)
    {
        var message = new MimeMessage();
        string caisse = destinataire.Length >= 11 ? destinataire.Substring(6, 2) + destinataire.Substring(8, 3) : "assureur";
        message.From.Add(new MailboxAddress("Assureur", caisse + "@assureur.invalid"));
        message.To.Add(MailboxAddress.Parse(adresse));
        message.Subject = "SV/" + emetteur + "/" + DateTime.Now.ToString("yyyyMMddHHmmss");
        var corps = new Multipart("mixed");
        lock (verrou)
        {
            string horodatage = Horodatage();
            foreach (var (type, texte) in pieces)
            {
                var gz = new MemoryStream();
                using (var z = new GZipStream(gz, CompressionMode.Compress, true))
                    z.Write(Encoding.Latin1.GetBytes(texte));
                gz.Position = 0;
                var piece = new MimePart("application", "octet-stream")
                {
                    Content = new MimeContent(gz),
                    ContentTransferEncoding = ContentEncoding.Base64,
                    FileName = type + horodatage,
                };
                piece.Headers.Add(HeaderId.ContentDescription, type + "/Z");
                corps.Add(piece);
            }
            message.Body = corps;
            message.WriteTo(Boite(adresse, horodatage));
        }
    }

    /// <summary>Un courrier (sans fichier) : tel quel dans la boîte de chacun de ses destinataires.</summary>
    public void Distribuer(IEnumerable<string> destinataires, MimeMessage message)
    {
        lock (verrou)
            foreach (string adresse in destinataires)
                message.WriteTo(Boite(adresse, Horodatage()));
    }

    string Horodatage() => DateTime.Now.ToString("yyMMddHHmmss") + (++compteur % 1000).ToString("000");

    /// <summary>Le fichier .eml d'un message dans la boîte de l'adresse, que POP3 sert.</summary>
    string Boite(string adresse, string horodatage)
    {
        string boite = Path.Combine(Dossier, adresse);
        Directory.CreateDirectory(boite);
        return Path.Combine(boite, horodatage + ".eml");
    }
}
