// Le côté POP3 du stand-in de l'assureur : un serveur POP3 (RFC 1939 : USER, PASS, STAT, LIST,
// UIDL, TOP, RETR, DELE, RSET, NOOP, QUIT, CAPA) sur les boîtes du dossier, une par adresse (les
// messages .eml que la caisse y dépose). L'utilisateur est l'adresse ; le mot de passe n'est pas
// contrôlé. Les messages marqués DELE sont effacés au QUIT.
using System.Net;
using System.Net.Sockets;
using System.Text;

namespace Assureur;

class Pop3(string dossier, int port)
{
    public async Task Servir()
    {
        var ecoute = new TcpListener(IPAddress.Loopback, port);
        ecoute.Start();
        while (true)
        {
            var client = await ecoute.AcceptTcpClientAsync();
            _ = Task.Run(() => Session(client));
        }
    }

    async Task Session(TcpClient client)
    {
        using var _ = client;
        var flux = client.GetStream();
        var lecteur = new StreamReader(flux, Encoding.ASCII);
        var ecrivain = new StreamWriter(flux, new UTF8Encoding(false)) { NewLine = "\r\n", AutoFlush = true };
        string utilisateur = null;
        List<string> messages = null;
        var effaces = new HashSet<int>();
        await ecrivain.WriteLineAsync("+OK assureur POP3");
        string ligne;
        while ((ligne = await lecteur.ReadLineAsync()) != null)
        {
            string[] mots = ligne.Split(' ', 3);
            string commande = mots[0].ToUpperInvariant();
            int n = mots.Length > 1 && int.TryParse(mots[1], out int v) ? v : 0;
            bool existe = messages != null && n >= 1 && n <= messages.Count && !effaces.Contains(n);
            var vivants = messages == null ? [] : Enumerable.Range(1, messages.Count).Where(i => !effaces.Contains(i)).ToList();
            switch (commande)
            {
                case "CAPA":
                    await ecrivain.WriteAsync("+OK\r\nUSER\r\nTOP\r\nUIDL\r\n.\r\n");
                    break;
                // USER and PASS are accepted after login too, and PASS loads the box again; RFC
                // 1939 allows them only before login.
                case "USER":
                    utilisateur = mots.Length > 1 ? mots[1] : "";
                    await ecrivain.WriteLineAsync("+OK");
                    break;
                case "PASS" when utilisateur != null:
                    string boite = Path.Combine(dossier, Path.GetFileName(utilisateur));
                    messages = Directory.Exists(boite) ? Directory.GetFiles(boite, "*.eml").OrderBy(f => f).ToList() : [];
                    await ecrivain.WriteLineAsync("+OK " + messages.Count + " message(s)");
                    break;
                case "STAT" when messages != null:
                    await ecrivain.WriteLineAsync($"+OK {vivants.Count} {vivants.Sum(i => new FileInfo(messages[i - 1]).Length)}");
                    break;
                case "LIST" or "UIDL" when messages != null:
                    string Valeur(int i) => commande == "LIST" ? new FileInfo(messages[i - 1]).Length.ToString() : Path.GetFileNameWithoutExtension(messages[i - 1]);
                    if (mots.Length > 1)
                        await ecrivain.WriteLineAsync(existe ? $"+OK {n} {Valeur(n)}" : "-ERR pas de tel message");
                    else
                        await ecrivain.WriteAsync("+OK\r\n" + string.Concat(vivants.Select(i => $"{i} {Valeur(i)}\r\n")) + ".\r\n");
                    break;
                case "RETR" or "TOP" when existe:
                    var texte = File.ReadAllText(messages[n - 1]).Replace("\r\n", "\n").Split('\n').ToList();
                    if (commande == "TOP")
                    {
                        int corps = texte.IndexOf("");
                        // Unlike RFC 1939, where TOP needs a line count, a missing or unreadable
                        // count gives 0 here, so only the headers and the blank line are sent; a
                        // message with no blank line is sent whole.
                        int garde = mots.Length > 2 && int.TryParse(mots[2], out int t) ? t : 0;
                        if (corps >= 0) texte = texte.Take(corps + 1 + garde).ToList();
                    }
                    await ecrivain.WriteAsync("+OK\r\n" + string.Concat(texte.Select(l => (l.StartsWith('.') ? "." : "") + l + "\r\n")) + ".\r\n");
                    break;
                case "DELE" when existe:
                    effaces.Add(n);
                    await ecrivain.WriteLineAsync("+OK");
                    break;
                // RSET and NOOP answer +OK before login as well, where RFC 1939 allows them only
                // once the mailbox is open.
                case "RSET":
                    effaces.Clear();
                    await ecrivain.WriteLineAsync("+OK");
                    break;
                case "NOOP":
                    await ecrivain.WriteLineAsync("+OK");
                    break;
                case "QUIT":
                    foreach (int i in effaces)
                        File.Delete(messages[i - 1]);
                    await ecrivain.WriteLineAsync("+OK");
                    return;
                default:
                    await ecrivain.WriteLineAsync("-ERR");
                    break;
            }
        }
    }
}
