/*
 * Declares P/Invoke signatures into the Windows smart-card library, together with the enum values
 * that callers pass in or compare results against.
 */
namespace LordeRia
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    internal class WinSCardOld
    {
        [DllImport("WinScard.dll")]
        public static extern int SCardEstablishContext(uint dwScope, IntPtr notUsed1, IntPtr notUsed2, out IntPtr phContext);
        [DllImport("WinScard.dll")]
        public static extern int SCardReleaseContext(IntPtr phContext);
        /// <summary>
        /// Returns uint rather than int, so its result compares directly with SDCard_Error values,
        /// which do not fit in a signed int.
        /// </summary>
        [DllImport("WinScard.dll")]
        public static extern uint SCardConnect(IntPtr hContext, string cReaderName, SDCard_ShareMode dwShareMode, SDCard_Protocol dwPrefProtocol, ref IntPtr phCard, ref IntPtr ActiveProtocol);
        [DllImport("WinScard.dll")]
        public static extern int SCardDisconnect(IntPtr hCard, int Disposition);
        [DllImport("WinScard.dll")]
        public static extern int SCardFreeMemory(int hContext, string cResourceToFree);
        [DllImport("WinScard.dll")]
        public static extern int SCardGetAttrib(IntPtr hCard, uint dwAttrId, [Out] byte[] pbAttr, ref int pcbAttrLen);
        /// <summary>
        /// Bound to the ANSI entry point, so mszReaders receives reader names as single-byte text.
        /// With a null buffer, the PC/SC call reports the required length in pcchReaders, which
        /// lets a caller size the array before a second call.
        /// </summary>
        [DllImport("WinScard.dll", EntryPoint="SCardListReadersA", CharSet=CharSet.Ansi)]
        public static extern int SCardListReaders(IntPtr hContext, byte[] mszGroups, byte[] mszReaders, ref uint pcchReaders);
        [DllImport("WinScard.dll")]
        public static extern int SCardStatus(IntPtr hCard, byte[] szReaderName, ref int pcchReaderLen, ref int pdwState, ref uint pdwProtocol, byte[] pbAtr, ref int pcbAtrLen);

        public enum SDCard_Error : uint
        {
            SCARD_E_UNKNOWN_READER = 0x80100009,
            SCARD_W_REMOVED_CARD = 0x80100069
        }

        public enum SDCard_Protocol
        {
            SCARD_PROTOCOL_RAW = 4,
            SCARD_PROTOCOL_T0 = 1,
            SCARD_PROTOCOL_T1 = 2
        }

        public enum SDCard_ShareMode
        {
            SCARD_SHARE_DIRECT = 3,
            SCARD_SHARE_EXCLUSIVE = 1,
            SCARD_SHARE_SHARED = 2
        }
    }
}
