/*
 * Wraps the card's PKCS#11 library, through Pkcs11Interop, in small types of its own.
 * Cryptoki.Instance loads the library once and lists its slots as Slot_t objects, and a Slot_t
 * opens a Session. A CryptokiObjectEnumerator searches that session's objects and yields
 * CryptokiObject handles whose attributes can be read, and CryptokiSign signs with a key given by
 * its handle. Each wrapper keeps the Pkcs11Interop object it came from, and the shared Factories
 * build the attributes, mechanisms and handles that are passed back to the library.
 */
using System;
using System.Collections.Generic;
using System.IO;
using Net.Pkcs11Interop.Common;
using Net.Pkcs11Interop.HighLevelAPI;

namespace cryptoki
{
    public struct CryptokiVersion
    {
        public byte Major;
        public byte Minor;
    }

    /// <summary>State of a session: unusable, open without PIN, or logged in.</summary>
    public enum SessionStatus
    {
        Ko,
        PinInactif,
        PinActif
    }

    /// <summary>
    /// The card's PKCS#11 library (the CPS middleware), loaded once. LibraryPath names it.
    /// </summary>
    public class Cryptoki : IDisposable
    {
        /// <summary>
        /// The constructor reads this, so any other name has to be set before Instance is first
        /// read; the default depends on whether the platform reports Unix.
        /// </summary>
        public static string LibraryPath = Environment.OSVersion.Platform == PlatformID.Unix ? "libcps3_pkcs11_lux.so" : "cps3_pkcs11_w32.dll";

        /// <summary>
        /// Every wrapper here uses these to build the attributes, mechanisms and object handles it
        /// hands back to the library.
        /// </summary>
        internal static readonly Pkcs11InteropFactories Factories = new Pkcs11InteropFactories();
        private static Cryptoki instance;
        internal readonly IPkcs11Library library;

        /// <summary>The library is taken beside the assemblies when it is there, as Mono takes a DllImport's.</summary>
        private Cryptoki()
        {
            // When the assembly's folder holds the library, its full path is used; otherwise the
            // bare name is left to the system's library search.
            string aCote = Path.Combine(Path.GetDirectoryName(typeof(Cryptoki).Assembly.Location), LibraryPath);
            // MultiThreaded asks for the library to be initialised for use from several threads.
            library = Factories.Pkcs11LibraryFactory.LoadPkcs11Library(Factories, File.Exists(aCote) ? aCote : LibraryPath, AppType.MultiThreaded);
        }

        public static Cryptoki Instance
        {
            get
            {
                // The first read loads the library; Dispose clears the field, so a later read
                // loads it again.
                if (instance == null)
                    instance = new Cryptoki();
                return instance;
            }
        }

        /// <summary>The slots, only those holding a card when tokenPresent is set.</summary>
        public List<Slot_t> GetSlotList(bool tokenPresent)
        {
            List<Slot_t> slots = new List<Slot_t>();
            // Each ISlot is wrapped in a new Slot_t, and the list is empty when no slot qualifies.
            foreach (ISlot s in library.GetSlotList(tokenPresent ? SlotsType.WithTokenPresent : SlotsType.WithOrWithoutTokenPresent))
                slots.Add(new Slot_t(s));
            return slots;
        }

        public Slot_t.TokenInfo GetTokenInfo(ulong slotId)
        {
            // Every slot is scanned, with or without a card, to find the given id.
            foreach (ISlot s in library.GetSlotList(SlotsType.WithOrWithoutTokenPresent))
            {
                if (s.SlotId == slotId)
                    return new Slot_t(s).GetTokenInfo();
            }
            // When no slot matches, the result is a default TokenInfo with a null Label and
            // SerialNumber and no flags.
            return new Slot_t.TokenInfo();
        }

        public LibraryInfo GetLibraryInfo()
        {
            ILibraryInfo i = library.GetInfo();
            return new LibraryInfo
            {
                CryptokiVersion = Version(i.CryptokiVersion),
                ManufacturerID = i.ManufacturerId,
                LibraryDescription = i.LibraryDescription,
                LibraryVersion = Version(i.LibraryVersion)
            };
        }

        private static CryptokiVersion Version(string v)
        {
            // A version string such as "2.40" gives Major 2 and Minor 40; a missing minor part
            // gives 0, and a null string is read as "0.0".
            string[] p = (v ?? "0.0").Split('.');
            return new CryptokiVersion { Major = byte.Parse(p[0]), Minor = p.Length > 1 ? byte.Parse(p[1]) : (byte)0 };
        }

        public void Dispose()
        {
            library.Dispose();
            instance = null;
        }
    }

    /// <summary>A reader slot of the PKCS#11 library.</summary>
    public class Slot_t
    {
        /// <summary>
        /// Only three bits are named here, but casting the library's raw flags keeps the unnamed
        /// bits in the value as well.
        /// </summary>
        [Flags]
        public enum SlotFlag : ulong
        {
            TokenPresent = CKF.CKF_TOKEN_PRESENT,
            RemovableDevice = CKF.CKF_REMOVABLE_DEVICE,
            HardwareSlot = CKF.CKF_HW_SLOT
        }

        [Flags]
        public enum TokenFlag : ulong
        {
            LoginRequired = CKF.CKF_LOGIN_REQUIRED,
            UserPinInitialized = CKF.CKF_USER_PIN_INITIALIZED,
            TokenInitialized = CKF.CKF_TOKEN_INITIALIZED
        }

        public struct SlotInfo
        {
            public string Description;
            public SlotFlag Flags;
        }

        public struct TokenInfo
        {
            public string Label;
            public string SerialNumber;
            public TokenFlag Flags;
        }

        internal readonly ISlot slot;

        internal Slot_t(ISlot slot)
        {
            this.slot = slot;
        }

        public ulong getId()
        {
            return slot.SlotId;
        }

        public SlotInfo getInformation()
        {
            ISlotInfo i = slot.GetSlotInfo();
            // PKCS#11 pads descriptions with blanks, so they are trimmed; the flags are the raw
            // bit field cast to SlotFlag.
            return new SlotInfo { Description = i.SlotDescription.Trim(), Flags = (SlotFlag)i.SlotFlags.Flags };
        }

        public TokenInfo GetTokenInfo()
        {
            ITokenInfo i = slot.GetTokenInfo();
            // The label and serial number are trimmed in the same way, and the raw token flags are
            // cast to TokenFlag.
            return new TokenInfo { Label = i.Label.Trim(), SerialNumber = i.SerialNumber.Trim(), Flags = (TokenFlag)i.TokenFlags.Flags };
        }

        public Session OpenSession(Session.SessionFlag flag)
        {
            // Any flag other than ReadWrite opens a read-only session.
            return new Session(slot.OpenSession(flag == Session.SessionFlag.ReadWrite ? SessionType.ReadWrite : SessionType.ReadOnly));
        }
    }

    public class Session : IDisposable
    {
        public enum SessionFlag
        {
            ReadOnly,
            ReadWrite
        }

        public enum UserType
        {
            SO,
            User
        }

        internal readonly ISession session;

        internal Session(ISession session)
        {
            this.session = session;
        }

        /// <summary>Logged in, open without PIN, or Ko when the card no longer answers.</summary>
        public SessionStatus Etat
        {
            get
            {
                try
                {
                    // The user-function states and the SO state count as logged in, the public
                    // states count as open without a PIN, and any exception while reading the info
                    // gives Ko.
                    CKS state = session.GetSessionInfo().State;
                    if (state == CKS.CKS_RO_USER_FUNCTIONS || state == CKS.CKS_RW_USER_FUNCTIONS || state == CKS.CKS_RW_SO_FUNCTIONS)
                        return SessionStatus.PinActif;
                    return SessionStatus.PinInactif;
                }
                catch (Exception)
                {
                    return SessionStatus.Ko;
                }
            }
        }

        public void Login(UserType user, string pin)
        {
            // User maps to CKU_USER and any other value to CKU_SO.
            session.Login(user == UserType.User ? CKU.CKU_USER : CKU.CKU_SO, pin);
        }

        public void Logout()
        {
            session.Logout();
        }

        public void Dispose()
        {
            session.Dispose();
        }
    }

    /// <summary>An attribute (type and raw value) of a card object.</summary>
    public class CryptokiAttribute
    {
        public enum CryptokiType : ulong
        {
            Class = CKA.CKA_CLASS,
            Label = CKA.CKA_LABEL,
            Value = CKA.CKA_VALUE,
            Id = CKA.CKA_ID
        }

        public CryptokiType Type;
        public byte[] Value;

        public CryptokiAttribute(CryptokiType type, byte[] value)
        {
            Type = type;
            Value = value;
        }
    }

    /// <summary>
    /// Wraps a found object; GetAttribute reads through the Session in which the object was found,
    /// so that session must still be open.
    /// </summary>
    public class CryptokiObject
    {
        private readonly Session session;
        internal readonly IObjectHandle handle;

        internal CryptokiObject(Session session, IObjectHandle handle)
        {
            this.session = session;
            this.handle = handle;
        }

        public ulong Handle
        {
            get { return handle.ObjectId; }
        }

        public CryptokiAttribute GetAttribute(CryptokiAttribute.CryptokiType type)
        {
            // Asks for the single attribute and takes the first returned value as raw bytes.
            List<IObjectAttribute> values = session.session.GetAttributeValue(handle, new List<CKA> { (CKA)type });
            return new CryptokiAttribute(type, values[0].GetValueAsByteArray());
        }
    }

    /// <summary>A search of the session's objects that hold every attribute of the pattern.</summary>
    public class CryptokiObjectEnumerator
    {
        private readonly Session session;
        /// <summary>
        /// Set from FindObjectsInit until Close, so that FindObjectsFinal runs only once per
        /// search.
        /// </summary>
        private bool ouvert;

        public CryptokiObjectEnumerator(Session session, CryptokiAttribute[] pattern)
        {
            this.session = session;
            List<IObjectAttribute> template = new List<IObjectAttribute>();
            // A class is given as a 32-bit value, as Windows holds CK_ULONG: it goes on as a number,
            // in this platform's CK_ULONG.
            foreach (CryptokiAttribute a in pattern)
                template.Add(a.Type == CryptokiAttribute.CryptokiType.Class
                    ? Cryptoki.Factories.ObjectAttributeFactory.Create(CKA.CKA_CLASS, (ulong)BitConverter.ToUInt32(a.Value, 0))
                    : Cryptoki.Factories.ObjectAttributeFactory.Create((CKA)a.Type, a.Value));
            // The session's search starts here; PKCS#11 allows only one active search per session,
            // so another enumerator on the same session needs Close to be called first.
            session.session.FindObjectsInit(template);
            ouvert = true;
        }

        public CryptokiObject[] GetObjects(int nombreMax)
        {
            List<CryptokiObject> objets = new List<CryptokiObject>();
            // Each call returns up to nombreMax handles and continues the same search, and an
            // empty array means the search is finished.
            foreach (IObjectHandle h in session.session.FindObjects(nombreMax))
                objets.Add(new CryptokiObject(session, h));
            return objets.ToArray();
        }

        public void Close()
        {
            // A second Close does nothing.
            if (ouvert)
                session.session.FindObjectsFinal();
            ouvert = false;
        }
    }

    public enum MechanismType : ulong
    {
        RSA_PKCS = CKM.CKM_RSA_PKCS,
        SHA1_RSA_PKCS = CKM.CKM_SHA1_RSA_PKCS,
        SHA256_RSA_PKCS = CKM.CKM_SHA256_RSA_PKCS
    }

    public class Mechanism
    {
        public readonly MechanismType Type;

        public Mechanism(MechanismType type)
        {
            Type = type;
        }
    }

    /// <summary>A key of the card, by object handle.</summary>
    public class CryptokiKey
    {
        /// <summary>
        /// This is the object id given by CryptokiObject.Handle, and CryptokiSign turns it back
        /// into an object handle.
        /// </summary>
        public readonly ulong Handle;

        public CryptokiKey(ulong handle)
        {
            Handle = handle;
        }
    }

    /// <summary>Signs with a key of the card and a mechanism.</summary>
    public class CryptokiSign
    {
        private readonly Session session;
        private readonly Mechanism mechanism;
        private readonly CryptokiKey key;

        public CryptokiSign(Session session, Mechanism mechanism, CryptokiKey key)
        {
            this.session = session;
            this.mechanism = mechanism;
            this.key = key;
        }

        public byte[] Sign(byte[] data, int offset, int length)
        {
            byte[] part = new byte[length];
            // Only the length bytes starting at offset are signed, and Array.Copy throws when that
            // range runs past the end of data.
            Array.Copy(data, offset, part, 0, length);
            // On every call the mechanism is built without parameters and the key handle is
            // rebuilt from its id.
            IMechanism m = Cryptoki.Factories.MechanismFactory.Create((CKM)mechanism.Type);
            IObjectHandle h = Cryptoki.Factories.ObjectHandleFactory.Create(key.Handle);
            return session.session.Sign(m, h, part);
        }
    }
}
