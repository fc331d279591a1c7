using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;
using TraitementSydetiaCA;

namespace LordeRia
{
    /// <summary>The SRT functions called through PRIVE_SRT_AppelerFonctionSRT.</summary>
    public enum Fonctions
    {
        ConsulterDonnee,
        ModifierDonnee,
        AnnulerModification,
        ControlerDonnees,
        AppliquerRegle,
        ControleComplet
    }

    /// <summary>
    /// One group of a SESAM-Vitale memory zone: the group number on two bytes, the group length,
    /// then each field as its length and its bytes. A length under 128 takes one byte; a longer
    /// one takes 0x80 + n followed by n bytes. Data is held as strings of one char per byte.
    /// </summary>
    public class Databloc
    {
        private readonly int type;
        private readonly List<string> fields = new List<string>();
        private long blocLen;

        public Databloc(int type)
        {
            this.type = type;
        }

        /// <summary>The group at position pos of the library's output zone of size bytes.</summary>
        public Databloc(IntPtr zone, uint size, int pos)
            : this(Lire(zone, size), pos)
        {
        }

        public Databloc(byte[] data, int pos)
            : this(Tools.VersChaine(data), pos)
        {
        }

        /// <summary>The group at position pos of data (one char per byte).</summary>
        public Databloc(string data, int pos)
        {
            int i = pos;
            if (data == null || data.Length < pos + 3)
                throw new ArgumentException("Bloc tronqué");
            type = (data[i] << 8) | data[i + 1];
            i += 2;
            long longueur = LireLongueur(data, ref i);
            long fin = i + longueur;
            if (fin > data.Length)
                throw new ArgumentException("Bloc tronqué");
            while (i < fin)
            {
                long lf = LireLongueur(data, ref i);
                fields.Add(data.Substring(i, (int)lf));
                i += (int)lf;
            }
            blocLen = fin - pos;
        }

        private static string Lire(IntPtr zone, uint size)
        {
            byte[] b = new byte[size];
            if (size > 0)
                Marshal.Copy(zone, b, 0, (int)size);
            return Tools.VersChaine(b);
        }

        private static long LireLongueur(string data, ref int i)
        {
            int premier = data[i++];
            if (premier < 0x80)
                return premier;
            long l = 0;
            for (int n = premier & 0x7F; n > 0; n--)
                l = (l << 8) | data[i++];
            return l;
        }

        private static string EcrireLongueur(long l)
        {
            if (l < 0x80)
                return ((char)l).ToString();
            StringBuilder octets = new StringBuilder();
            while (l > 0)
            {
                octets.Insert(0, (char)(l & 0xFF));
                l >>= 8;
            }
            return (char)(0x80 | octets.Length) + octets.ToString();
        }

        public int GetNumType()
        {
            return type;
        }

        public int GetFieldsCount()
        {
            return fields.Count;
        }

        public string GetField(int index)
        {
            return fields[index];
        }

        public void AddField(string valeur)
        {
            fields.Add(valeur ?? "");
            blocLen = 0;
        }

        /// <summary>The group as the library reads it (one char per byte).</summary>
        public string GetCalculatedBloc()
        {
            StringBuilder contenu = new StringBuilder();
            foreach (string f in fields)
                contenu.Append(EcrireLongueur(f.Length)).Append(f);
            return "" + (char)((type >> 8) & 0xFF) + (char)(type & 0xFF) + EcrireLongueur(contenu.Length) + contenu;
        }

        /// <summary>Length in bytes of the whole group.</summary>
        public uint GetBlocLen()
        {
            if (blocLen == 0)
                blocLen = GetCalculatedBloc().Length;
            return (uint)blocLen;
        }

        /// <summary>
        /// Writes the group to the FISISV log when the AffichageBlocsDebug option of fisisv32.ini
        /// is set, or when force is.
        /// </summary>
        public void DebugDisplay(string titre, bool force)
        {
            if (!force && DeclareCS32.GetPrivateProfileInt(Fisisv.OPTIONS_SECTION, "AffichageBlocsDebug", 0, structures_publiques_generales.fisisv32ini) == 0)
                return;
            StringBuilder s = new StringBuilder(titre + " : groupe " + type.ToString("0000"));
            for (int i = 0; i < fields.Count; i++)
                s.Append(" [" + (i + 1) + "]=" + fields[i]);
            Tools.printLog(s.ToString());
        }
    }

    /// <summary>The groups of an input zone, in order.</summary>
    public class DatablocArray
    {
        private readonly List<Databloc> groupes = new List<Databloc>();

        public void AddGroup(Databloc bloc)
        {
            groupes.Add(bloc);
        }

        public int GetGroupsCount()
        {
            return groupes.Count;
        }

        public Databloc GetGroup(int index)
        {
            return groupes[index];
        }

        /// <summary>All the groups as one zone (one char per byte).</summary>
        public string GetBloc()
        {
            StringBuilder s = new StringBuilder();
            foreach (Databloc b in groupes)
                s.Append(b.GetCalculatedBloc());
            return s.ToString();
        }

        public uint GetBlocLen()
        {
            return (uint)GetBloc().Length;
        }
    }

    /// <summary>The groups of the invoice (FSE) being made.</summary>
    public class CFse : DatablocArray
    {
    }

    /// <summary>The structures of the lot being made.</summary>
    public class CLot
    {
        private readonly List<Databloc> structures = new List<Databloc>();

        public void AddStruct(Databloc bloc)
        {
            structures.Add(bloc);
        }

        public int GetStructsCount()
        {
            return structures.Count;
        }

        public Databloc GetStruct(int index)
        {
            return structures[index];
        }
    }

    /// <summary>Conversions, logging and error trapping of the FISISV port.</summary>
    public static class Tools
    {
        internal static string VersChaine(byte[] b)
        {
            char[] c = new char[b.Length];
            for (int i = 0; i < b.Length; i++)
                c[i] = (char)b[i];
            return new string(c);
        }

        /// <summary>Appends a dated line to FISISV.log in the instance folder.</summary>
        public static void printLog(string message)
        {
            try
            {
                File.AppendAllText(CommonServices.cheminInstanceApplication + "/FISISV.log", DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + " : " + message + Environment.NewLine);
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Passes the return code through; a negative (bridge) code is also shown when the
        /// AffichageMessages option is set.
        /// </summary>
        public static int TrapFISISVError(long err)
        {
            if (err < 0 && DeclareCS32.GetPrivateProfileInt(Fisisv.OPTIONS_SECTION, "AffichageMessages", 0, structures_publiques_generales.fisisv32ini) != 0)
                structures_publiques_generales.TLSI_librairie.AfficherPopUp("Erreur FISISV " + err, PopupErreurType.Erreur, "");
            return (int)err;
        }

        public static ushort TrapSSVError(this ushort err)
        {
            return FISISV_SSV.TrapSSVError(err);
        }

        /// <summary>
        /// A group given as text ("000005&lt;#F&gt;AB&lt;#F&gt;C&lt;#F&gt;": the type on six
        /// digits, then each field followed by the separator); null when the type is not a
        /// number.
        /// </summary>
        public static Databloc PRIVE_SSVBuffer2Databloc(string buffer, long longueur)
        {
            if (buffer == null)
                return null;
            if (longueur > 0 && longueur < buffer.Length)
                buffer = buffer.Substring(0, (int)longueur);
            int type;
            if (buffer.Length < 6 || !int.TryParse(buffer.Substring(0, 6), out type))
                return null;
            Databloc bloc = new Databloc(type);
            string[] champs = buffer.Substring(6).Split(new[] { Fisisv.FISISV_SEPAR }, StringSplitOptions.None);
            // The text starts and ends with a separator: the first and last pieces are empty.
            for (int i = 1; i < champs.Length - 1; i++)
                bloc.AddField(champs[i]);
            return bloc;
        }

        public static Databloc PRIVE_SSVBuffer2Databloc(byte[] buffer, long longueur)
        {
            return buffer == null ? null : PRIVE_SSVBuffer2Databloc(VersChaine(buffer), longueur);
        }

        /// <summary>A group given as text, as the VB modules' SSVBloc.</summary>
        public static Structures_publiques_services.SSVBloc SSVBuffer2Bloc(string buffer)
        {
            Structures_publiques_services.SSVBloc bloc = new Structures_publiques_services.SSVBloc();
            bloc.Fields = new string[0];
            int type;
            int.TryParse(buffer.Length >= 6 ? buffer.Substring(0, 6) : buffer, out type);
            bloc.Type = type;
            int p1 = buffer.IndexOf(Fisisv.FISISV_SEPAR, StringComparison.Ordinal);
            List<string> champs = new List<string>();
            while (p1 >= 0)
            {
                int debut = p1 + Fisisv.FISISV_SEPAR.Length;
                int p2 = buffer.IndexOf(Fisisv.FISISV_SEPAR, debut, StringComparison.Ordinal);
                if (p2 < 0)
                    break;
                champs.Add(buffer.Substring(debut, p2 - debut));
                p1 = p2;
            }
            bloc.Fields = champs.Count > 0 ? champs.ToArray() : new string[1];
            bloc.FieldsCount = champs.Count;
            return bloc;
        }

        /// <summary>
        /// On success, replaces (when vider is set) the output structures with the groups of the
        /// library's output zone.
        /// </summary>
        public static void PRIVE_StockerStruct(ushort errcode, IntPtr zone, uint taille, bool vider)
        {
            if (errcode != 0)
                return;
            if (vider)
                Fisisv.ClearStruct();
            string donnees = VersChaine(LireZone(zone, taille));
            for (int i = 0; i < donnees.Length;)
            {
                Databloc bloc = new Databloc(donnees, i);
                Fisisv.AddStruct(bloc);
                bloc.DebugDisplay("Bloc en sortie", false);
                i += (int)bloc.GetBlocLen();
            }
        }

        private static byte[] LireZone(IntPtr zone, uint taille)
        {
            byte[] b = new byte[taille];
            if (taille > 0 && zone != IntPtr.Zero)
                Marshal.Copy(zone, b, 0, (int)taille);
            return b;
        }

        /// <summary>Logs the groups of a zone when the option cleIni of fisisv32.ini is set.</summary>
        public static void PRIVE_AfficherStruct(string titre, string cleIni, string bloc, uint longueur)
        {
            if (bloc == null || DeclareCS32.GetPrivateProfileInt(Fisisv.OPTIONS_SECTION, cleIni, 0, structures_publiques_generales.fisisv32ini) == 0)
                return;
            for (int i = 0; i < longueur && i < bloc.Length;)
            {
                Databloc d = new Databloc(bloc, i);
                d.DebugDisplay(titre, true);
                i += (int)d.GetBlocLen();
            }
        }
    }
}
