/*
 * Serves one chat connection on its own background thread. After a TLS handshake with the server's
 * certificate, it reads one login or registration, answers with one byte, then loops on commands
 * until the stream fails. Users are shared through the static ServerChat.users dictionary, whose
 * UserInfo records hold the live Client while that user is logged in. Writes to a connection's
 * writer are made under a lock on that Client, because another client's thread writes Received
 * messages into it. Every exit goes through CloseConn, which marks the user away only if this
 * connection is still the user's current one.
 */
using System;
using System.IO;
using System.Net.Security;
using System.Net.Sockets;
using System.Security.Authentication;
using System.Threading;

namespace LordeRia.ChatUtil
{
    /// <summary>
    /// Commands of the chat protocol, one byte each before their arguments. The refusals of a
    /// login or registration are the IMError codes (3 to 7).
    /// </summary>
    public enum ServerChatCommand : byte
    {
        OK = 0,
        Login = 1,
        Register = 2,
        IsAvailable = 8,
        Send = 9,
        Received = 10,
        AvailabilityUpdated = 11,
        Ping = 12
    }

    /// <summary>A registered chat user; its connection exists only while it is logged in.</summary>
    [Serializable]
    public class UserInfo
    {
        public string UserName;
        public string Password;
        /// <summary>
        /// Only the name and password survive serialization, so a saved user reloads as logged out
        /// with no connection.
        /// </summary>
        [NonSerialized] public bool LoggedIn;
        [NonSerialized] public Client Connection;
        [NonSerialized] public DateTime lastPing;

        public UserInfo(string userName, string password)
        {
            UserName = userName;
            Password = password;
        }
    }

    /// <summary>
    /// One client connected to the chat server, over TLS with the server's certificate: it logs
    /// in or registers, then pings, asks whether a user is there and sends messages.
    /// </summary>
    public class Client
    {
        private readonly ServerChat server;
        private readonly TcpClient tcp;
        private SslStream ssl;
        public BinaryReader br;
        public BinaryWriter bw;
        private UserInfo user;

        public Client(ServerChat server, TcpClient tcp)
        {
            this.server = server;
            this.tcp = tcp;
            // The thread starts at once, so br and bw stay null until the handshake ends.
            // Connection is only set after that point, so other threads never see a Client without
            // a writer.
            new Thread(Servir) { IsBackground = true }.Start();
        }

        private void Servir()
        {
            try
            {
                // With false, closing the SslStream also closes the underlying network stream.
                ssl = new SslStream(tcp.GetStream(), false);
                // Only TLS 1.2 is allowed, no client certificate is required, and certificate
                // revocation is checked.
                ssl.AuthenticateAsServer(server.cert, false, SslProtocols.Tls12, true);
                // BinaryReader and BinaryWriter strings are UTF-8 with a length prefix, so both
                // ends must use this framing.
                br = new BinaryReader(ssl, System.Text.Encoding.UTF8);
                bw = new BinaryWriter(ssl, System.Text.Encoding.UTF8);

                // The first message is a command byte, a name and a password. Any command other
                // than Register counts as a login.
                ServerChatCommand demande = (ServerChatCommand)br.ReadByte();
                string nom = br.ReadString();
                string motDePasse = br.ReadString();
                byte reponse = Connexion(demande, nom, motDePasse);
                bw.Write(reponse);
                bw.Flush();
                // On a refusal, only the one-byte code is sent, then the connection closes.
                if (reponse != (byte)ServerChatCommand.OK)
                {
                    CloseConn();
                    return;
                }
                ServerChat.informerUserAvailable(user.UserName, true);

                // Connected reflects the last I/O. A peer that closes makes ReadByte throw, which
                // the empty catch turns into the CloseConn below.
                while (tcp.Connected)
                {
                    ServerChatCommand commande = (ServerChatCommand)br.ReadByte();
                    if (commande == ServerChatCommand.Ping)
                    {
                        // A ping only refreshes lastPing; nothing is sent back.
                        user.lastPing = DateTime.Now;
                    }
                    else if (commande == ServerChatCommand.IsAvailable)
                    {
                        string qui = br.ReadString();
                        UserInfo u;
                        bool present = ServerChat.users.TryGetValue(qui, out u) && u.LoggedIn;
                        // The lock keeps this reply from interleaving with a Received message that
                        // another client's thread writes to this client.
                        lock (this)
                        {
                            bw.Write((byte)ServerChatCommand.IsAvailable);
                            bw.Write(qui);
                            bw.Write(present);
                            bw.Flush();
                        }
                    }
                    else if (commande == ServerChatCommand.Send)
                    {
                        string destinataire = br.ReadString();
                        string message = br.ReadString();
                        UserInfo u;
                        // A message to an unknown or absent user is dropped, and the sender gets
                        // no reply.
                        if (ServerChat.users.TryGetValue(destinataire, out u) && u.LoggedIn && u.Connection != null)
                        {
                            lock (u.Connection)
                            {
                                u.Connection.bw.Write((byte)ServerChatCommand.Received);
                                u.Connection.bw.Write(user.UserName);
                                u.Connection.bw.Write(message);
                                u.Connection.bw.Flush();
                            }
                        }
                    }
                }
            }
            catch (Exception)
            {
            }
            CloseConn();
        }

        /// <summary>OK, or the IMError code that refuses the login or registration.</summary>
        private byte Connexion(ServerChatCommand demande, string nom, string motDePasse)
        {
            // Names and passwords of fewer than 3 characters are refused, so "ab" fails and "abc"
            // passes. Both are checked before the dictionary is used.
            if (nom.Length < 3)
                return (byte)IMError.TooUserName;
            if (motDePasse.Length < 3)
                return (byte)IMError.TooPassword;
            UserInfo u;
            bool existe = ServerChat.users.TryGetValue(nom, out u);
            if (demande == ServerChatCommand.Register)
            {
                if (existe)
                    return (byte)IMError.Exists;
                u = new UserInfo(nom, motDePasse);
                // New users are added and saved at once, then logged in on this same connection.
                ServerChat.users.Add(nom, u);
                server.SaveUsers();
            }
            else
            {
                if (!existe)
                    return (byte)IMError.NoExists;
                if (u.Password != motDePasse)
                    return (byte)IMError.WrongPassword;
            }
            // A second login under the same name replaces Connection. The old Client keeps
            // running, but its CloseConn no longer marks the user away.
            user = u;
            u.LoggedIn = true;
            u.Connection = this;
            u.lastPing = DateTime.Now;
            return (byte)ServerChatCommand.OK;
        }

        public void CloseConn()
        {
            try
            {
                if (ssl != null)
                    ssl.Close();
                tcp.Close();
            }
            catch (Exception)
            {
            }
            // The check on Connection == this stops an old, replaced connection from logging out
            // the user's newer one.
            if (user != null && user.Connection == this)
            {
                user.LoggedIn = false;
                user.Connection = null;
                ServerChat.informerUserAvailable(user.UserName, false);
            }
        }
    }
}
