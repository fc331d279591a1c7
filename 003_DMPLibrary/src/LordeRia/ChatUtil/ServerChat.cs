/*
 * Runs a LAN chat server that makes itself known through a shared file, chat.chat, in the server
 * folder, and defines the event-argument types for errors, availability changes and received
 * messages. checkServer reads that file, whose masked content is the current server's IPv4
 * address; if the file is missing or stale, it can build a new ServerChat, which binds a
 * TcpListener and writes its own masked address there. Every 10 seconds the timer rewrites the
 * file to keep it fresh, shuts the instance down if another address now owns it, and drops users
 * that stopped pinging. A background thread accepts connections and passes each one to a new
 * Client. The static users dictionary is shared by all of these paths and is kept in users.dat
 * through BinaryFormatter.
 */
using System;
using System.Net;
using System.Text;
using System.Threading;
using System.Net.Sockets;
using System.Security.Cryptography.X509Certificates;
using System.Timers;
using System.IO;
using System.Collections.Generic;
using System.Runtime.Serialization.Formatters.Binary;
using System.Linq;

namespace LordeRia.ChatUtil
{

    /// <summary>
    /// Carries a single IMError value, fixed at construction, to event handlers.
    /// </summary>
    public class IMErrorEventArgs : EventArgs
    {
        IMError err;

        public IMErrorEventArgs(IMError error)
        {
            err = error;
        }

        public IMError Error
        {
            get { return err; }
        }
    }

    /// <summary>
    /// Reports that a user became available or unavailable; the values are set once in the
    /// constructor.
    /// </summary>
    public class IMAvailEventArgs : EventArgs
    {
        string user;
        bool avail;

        public IMAvailEventArgs(string user, bool avail)
        {
            this.user = user;
            this.avail = avail;
        }

        public string UserName
        {
            get { return user; }
        }

        public bool IsAvailable
        {
            get { return avail; }
        }
    }

    /// <summary>
    /// Holds the sender name and text of a received message, both fixed at construction.
    /// </summary>
    public class IMReceivedEventArgs : EventArgs
    {
        string user;
        string msg;

        public IMReceivedEventArgs(string user, string msg)
        {
            this.user = user;
            this.msg = msg;
        }

        public string From
        {
            get { return user; }
        }

        public string Message
        {
            get { return msg; }
        }
    }

    public class ServerChat
    {
        public X509Certificate2 cert;
        /// <summary>
        /// The one running server, set and cleared by checkServer and cleared again by timer_Tick
        /// when the address file is taken over.
        /// </summary>
        public static ServerChat ServerChatInstance = null;
        public IPAddress ip = IPAddress.Parse("127.0.0.1");
        public TcpListener server;
        /// <summary>
        /// Static flag set to true only in checkServer after it builds a server, and set back to
        /// false whenever a fresh address file from another run is read.
        /// </summary>
        public static bool estServeur = false;
        public int port = 2000;
        /// <summary>
        /// Read by Listen's loop; Dispose sets it to false so the accept thread leaves after the
        /// listener is stopped.
        /// </summary>
        public bool running = true;
        public string ipAddress = "";
        public Thread serverThread;
        /// <summary>
        /// Static and keyed by user name, so every instance, the timer and informerUserAvailable
        /// all work on the same set of users.
        /// </summary>
        public static Dictionary<string, UserInfo> users = new Dictionary<string, UserInfo>();
        private System.Timers.Timer timer;
        private string usersFileName = CommonServices.cheminInstanceApplication + "\\users.dat";

        /// <summary>
        /// Every failure is caught and printed, so construction never throws. If rafraichirIP
        /// returns "", IPAddress.Parse("") throws, the listener is never started and no timer or
        /// thread is created.
        /// </summary>
        public ServerChat()
        {
            try
            {
                string appDirectory = System.IO.Directory.GetCurrentDirectory();
                string certFilePath = appDirectory + @"/server.pfx";
                cert = new X509Certificate2(certFilePath, "CERTIFICATE_PASSWORD");
                Console.WriteLine("----- InstantMessenger Server -----");

                // Load Users
                LoadUsers();

                // Start server
                Console.WriteLine("[{0}] Starting server...", DateTime.Now);
                ipAddress = rafraichirIP(true);
                ip = IPAddress.Parse(ipAddress);
                server = new TcpListener(ip, port);
                server.Start();
                Console.WriteLine("[{0}] Server is running properly!", DateTime.Now);

                initializeTimerAndThread();
            }
            catch (Exception e)
            {
                Console.WriteLine(e.ToString());
            }
        }
        /// <summary>
        /// The null checks make repeated calls safe: the timer and the accept thread are each
        /// created only once. A listener whose socket is not bound is rebuilt on the same ip and
        /// port.
        /// </summary>
        public void initializeTimerAndThread()
        {
            if (!server.Server.IsBound)
            {
                server.Server.Close();
                server.Stop();
                server = new TcpListener(ip, port);
                server.Start();
            }
            if (timer == null)
            {
                // Intialisation du timer
                timer = new System.Timers.Timer(10000);
                timer.Elapsed += timer_Tick;
                timer.Start();
            }
            if (serverThread == null)
            {
                // Listen for client connections
                serverThread = new Thread(Listen);
                serverThread.IsBackground = true;
                serverThread.Start();
            }
        }
        /// <summary>
        /// Stopping the listener makes a blocked AcceptTcpClient throw, and with running false
        /// Listen then breaks out. Join(0) does not wait for that thread to end.
        /// </summary>
        public void Dispose()
        {
            if (timer != null)
            {
                timer.Stop();
            }
            running = false;

            foreach (KeyValuePair<string, UserInfo> userPair in users)
                if (userPair.Value.Connection != null)
                    userPair.Value.Connection.CloseConn();

            if (server != null)
            {
                server.Stop();
                server.Server.Close();
            }

            if (serverThread != null)
                serverThread.Join(0);
        }

        /// <summary>
        /// Returns the address of the current server or "" on any failure. A file not written for
        /// more than 60 seconds is deleted and counts as absent. With no usable address and
        /// pourServeur false, any old instance is disposed and a new one is built, whose address
        /// becomes the result.
        /// </summary>
        public static string checkServer(bool pourServeur)
        {
            try
            {
                string res = "";

                string cheminFic =  structures_publiques_generales.cheminDossierServeur + "/chat.chat";

                if (File.Exists(cheminFic))
                {
                    FileInfo infoFic = new FileInfo(cheminFic);
                    if (infoFic.LastWriteTime < DateTime.Now.AddSeconds(-60))
                        infoFic.Delete();
                    else
                    {
                        using (StreamReader sr = new StreamReader(cheminFic))
                        {
                            estServeur = false;
                            res = sr.ReadLine();
                            res = desappliquerMasque(res, typeof(ServerChat).Name);
                        }
                    }
                }
                // res is still "" here when the file was missing or stale; a fresh file from
                // another server skips the rebuild.
                if (res.Length == 0)
                {
                    if (!pourServeur)
                    {
                        if (ServerChatInstance != null)
                        {
                            ServerChatInstance.Dispose();
                            ServerChatInstance = null;
                        }
                        ServerChatInstance = new ServerChat();
                        res = ServerChatInstance.ipAddress;
                        estServeur = true;
                    }
                }
                return res;
            }
            catch (Exception)
            {
                return "";
            }
        }

        /// <summary>
        /// Adds the mask's ASCII codes to the string's codes one by one, cycling through the mask,
        /// and keeps each sum modulo 128. With the mask "ServerChat", '1' (49) plus 'S' (83) gives
        /// 132, which is stored as 4.
        /// </summary>
        public string appliquerMasque(string chaineOri, string masque)
        {
            int index = 0;
            byte[] bMasque = Encoding.ASCII.GetBytes(masque);
            byte[] bChaineOri = Encoding.ASCII.GetBytes(chaineOri);

            for(int i=0; i < bChaineOri.Length; i++)
            {
                int cara = bChaineOri[i];
                cara += bMasque[index];
                cara = cara % 128;
                bChaineOri[i] = (byte)cara;

                index++;
                index = index % (bMasque.Length);
            }
            return Encoding.ASCII.GetString(bChaineOri);
        }

        /// <summary>
        /// Reverses appliquerMasque by subtracting the same mask bytes and adding 128 to any
        /// negative result: 4 minus 83 is -79, and adding 128 gives 49, which is '1'. The writer
        /// masks with this.GetType().Name, so for a ServerChat instance both sides use the same
        /// mask.
        /// </summary>
        public static string desappliquerMasque(string chaineOri, string masque)
        {
            int index = 0;
            byte[] bMasque = Encoding.ASCII.GetBytes(masque);
            byte[] bChaineOri = Encoding.ASCII.GetBytes(chaineOri);

            for (int i = 0; i < bChaineOri.Length; i++)
            {
                int cara = bChaineOri[i];
                cara -= bMasque[index];
                if (cara < 0)
                    cara += 128;
                bChaineOri[i] = (byte)cara;

                index++;
                index = index % (bMasque.Length);
            }
            return Encoding.ASCII.GetString(bChaineOri);
        }

        /// <summary>
        /// Returns the first IPv4 address in the DNS entry for the local host name and skips IPv6
        /// entries.
        /// </summary>
        public static string GetLocalIPAddress()
        {
            var host = Dns.GetHostEntry(Dns.GetHostName());
            foreach (var ip in host.AddressList)
            {
                if (ip.AddressFamily == AddressFamily.InterNetwork)
                {
                    return ip.ToString();
                }
            }
            throw new Exception("No network adapters with an IPv4 address in the system!");
        }

        /// <summary>
        /// Returns the local address after writing it, masked, to chat.chat, or "" when the write
        /// fails or another address already holds a fresh file. With creation true the file is
        /// overwritten without being read.
        /// </summary>
        public string rafraichirIP(bool creation)
        {
            string ip = GetLocalIPAddress();
            if (!creation)
            {
                string OldIp = "";
                string cheminFic = structures_publiques_generales.cheminDossierServeur+ "/chat.chat";

                if (File.Exists(cheminFic))
                {
                    FileInfo infoFic = new FileInfo(cheminFic);
                    // The file is judged by its last write time, as in checkServer, so it is
                    // replaced through chat2.chat once it has not been written for 60 seconds.
                    if (infoFic.LastWriteTime < DateTime.Now.AddSeconds(-60))
                    {
                        try
                        {
                            string contenu = appliquerMasque(ip, this.GetType().Name);
                            // The new content goes to chat2.chat first and is then moved into
                            // place, so chat.chat is replaced as a whole.
                            File.WriteAllText( structures_publiques_generales.cheminDossierServeur + "/chat2.chat", contenu);
                            File.Delete( structures_publiques_generales.cheminDossierServeur + "/chat.chat");
                            File.Move( structures_publiques_generales.cheminDossierServeur + "/chat2.chat", structures_publiques_generales.cheminDossierServeur + "/chat.chat");
                            return ip;
                        }
                        catch (Exception)
                        {
                            estServeur = false;
                            return "";
                        }
                    }
                    using (StreamReader sr = new StreamReader(cheminFic))
                    {
                        estServeur = false;
                        OldIp = sr.ReadLine();
                        OldIp = desappliquerMasque(OldIp, typeof(ServerChat).Name);
                    }
                }
                // An address that differs from this host's means another machine now runs the
                // server, so this one must give way. A matching or empty address falls through and
                // rewrites the file, which also renews its write time.
                if ((OldIp.Length > 0) && (OldIp != ip))
                {
                    return "";
                }
            }
            try
            {
                string contenu = appliquerMasque(ip, this.GetType().Name);
                File.WriteAllText( structures_publiques_generales.cheminDossierServeur + "/chat.chat", contenu);

                return ip;
            }
            catch (Exception)
            {
                return "";
            }
        }
        //timer
        private void timer_Tick(object source, ElapsedEventArgs e)
        {
            // Stopping the timer first keeps ticks from overlapping while this one works; each
            // path that goes on restarts it.
            timer.Stop();
            try
            {
                ipAddress = rafraichirIP(false);
            }
            catch (Exception)
            {
                timer.Start();
                return;
            }

            // The server has lost ownership of the address file, so all connections are closed and
            // the instance is torn down. The timer is not restarted here.
            if (ipAddress == "")
            {
                foreach (KeyValuePair<string, UserInfo> userPair in users)
                    if (userPair.Value.Connection != null)
                        userPair.Value.Connection.CloseConn();
                users.Clear();
                serverThread.Abort();
                estServeur = false;
                if (ServerChatInstance != null)
                    ServerChatInstance.Dispose();
                ServerChatInstance = null;
                return;
            }

            foreach (KeyValuePair<string, UserInfo> userPair in users)
            {
                // A user is dropped when its last ping is more than 30 seconds old; with lastPing
                // at 12:00:00, a tick at 12:00:31 removes it.
                if(userPair.Value.lastPing.AddSeconds(30) < DateTime.Now)
                {
                    if (userPair.Value.Connection != null)
                    {
                        Console.WriteLine("[{0}] User {1} timed out!", DateTime.Now, userPair.Key);
                        userPair.Value.Connection.CloseConn();
                    }
                    // Send the message to other clients
                    foreach (KeyValuePair<string, UserInfo> user in users)
                    {
                        if (user.Value.Connection != null)
                        {
                            // Send the command
                            try
                            {
                                // Same wire order as in informerUserAvailable: command byte, user
                                // name, then availability false. A failed write to one client is
                                // ignored, so the others still get the update.
                                user.Value.Connection.bw.Write((byte)ServerChatCommand.AvailabilityUpdated);
                                user.Value.Connection.bw.Write(userPair.Key);
                                user.Value.Connection.bw.Write(false);
                                user.Value.Connection.bw.Flush();
                            }
                            catch (Exception)
                            {
                            }
                        }
                    }
                    users.Remove(userPair.Key);
                    SaveUsers();
                    // Removing an entry invalidates the foreach enumerator, so at most one
                    // timed-out user is handled per tick and any others wait for later ticks.
                    break;
                }
            }
            timer.Start();
        }
        /// <summary>
        /// Runs on the background thread. Accept errors are ignored while running is true, so the
        /// loop keeps serving.
        /// </summary>
        private void Listen()
        {
            while (running)
            {
                try
                {
                    // Accept client
                    TcpClient tcpClient = server.AcceptTcpClient();

                    // Create the client
                    new Client(this, tcpClient);
                }
                catch (Exception)
                {
                    if (!running) break;
                }
            }
        }
        /// <summary>
        /// FileMode.Create truncates users.dat, and the whole users dictionary is written as a
        /// single UserInfo array.
        /// </summary>
        public void SaveUsers()
        {
            try
            {
                Console.WriteLine("[{0}] Saving users...", DateTime.Now);

                // Open the file
                BinaryFormatter formatter = new BinaryFormatter();
                FileStream fs = new FileStream(usersFileName, FileMode.Create, FileAccess.Write);

                // Serialize the array
                formatter.Serialize(fs, users.Values.ToArray());

                // Close the file
                fs.Close();

                Console.WriteLine("[{0}] Users saved!", DateTime.Now);
            }
            catch (Exception e)
            {
                Console.WriteLine(e.ToString());
            }
        }
        /// <summary>
        /// A missing or unreadable file, or duplicate user names in it (ToDictionary throws on
        /// those), is silently ignored and leaves users as it was.
        /// </summary>
        public void LoadUsers()
        {
            try
            {
                Console.WriteLine("[{0}] Loading users...", DateTime.Now);

                // Open the file
                BinaryFormatter formatter = new BinaryFormatter();
                FileStream fs = new FileStream(usersFileName, FileMode.Open, FileAccess.Read);

                // Deserialize the array
                UserInfo[] listUsers = (UserInfo[])formatter.Deserialize(fs);

                // Close the stream
                fs.Close();

                // Load the users
                users = listUsers.ToDictionary(u => u.UserName, u => u);

                Console.WriteLine("[{0}] Users loaded! ({1})", DateTime.Now, users.Count);
            }
            catch
            {
            }
        }
        /// <summary>
        /// Sends an availability update about userName to every other logged-in user.
        /// </summary>
        public static void informerUserAvailable(string userName, bool disponible)
        {
            foreach (UserInfo user in users.Values)
            {
                if ((user.UserName != userName) && user.LoggedIn)
                {
                    // Check if we're connected
                    if (user.Connection == null)
                    {
                        // Removing an entry invalidates the enumerator, so the loop stops here,
                        // and users later in the dictionary are not told about this change.
                        users.Remove(user.UserName);
                        break;
                    }
                    // Send the message
                    user.Connection.bw.Write((byte)ServerChatCommand.AvailabilityUpdated);
                    user.Connection.bw.Write(userName);
                    user.Connection.bw.Write(disponible);
                    user.Connection.bw.Flush();

                    // Done
                    Console.WriteLine("[{0}] ({1} -> {2}) Message sent!", DateTime.Now, userName, user.UserName);
                }
            }
        }
    }
}
