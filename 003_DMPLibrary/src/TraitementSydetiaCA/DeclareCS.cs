/*
 * Declares Win32 and shell entry points and adds helpers that turn placeholder paths into real
 * folders. DeclareCS32 exposes native imports for file handles, INI access, module loading and
 * window focus, plus a check that the foreground window belongs to this process. Declare32Struct
 * holds interop structs, constants and static settings fields, and checks whether a process's
 * parent still exists. Its path helpers chain together: getInstallPath sends "%"-prefixed names to
 * Chemin, which calls the folder getters or reads table folders from sesam.ini. Helper casts
 * native function pointers to typed delegates and classifies exceptions as critical.
 */
using System.Runtime.InteropServices;
using System;
using System.Diagnostics;
using System.Windows.Forms;
using Microsoft.VisualBasic;

namespace TraitementSydetiaCA
{
	public static class DeclareCS32
	{
		[DllImport("shell32.dll", EntryPoint = "ShellExecute")]
		public static extern int ShellExecute(int hwnd, string lpOperation, string lpFile, string lpParameters, string lpDirectory, int nShowCmd);
        //fonctions en relation avec flic32c.dll
        [DllImport("Flic32c.DLL", EntryPoint = "Flic32c_VerifLicence")]
        public static extern int Flic32c_VerifLicence(int lProduit, int lModule, int bDemander, int bPremiereExecUniquement);

		//fonctions en relation avec SESAM-Vitale
		[DllImport("kernel32", EntryPoint = "GetFileSize")]
		public static extern int GetFileSize(int hFile, ref int lpFileSizeHigh);
		[DllImport("kernel32", EntryPoint = "CreateFile")]
		public static extern int CreateFile(string lpFileName, uint dwDesiredAccess, int dwShareMode, ref Declare32Struct.SECURITY_ATTRIBUTES lpSecurityAttributes, int dwCreationDisposition, int dwFlagsAndAttributes, int hTemplateFile);
		[DllImport("kernel32", EntryPoint = "CloseHandle")]
		public static extern int CloseHandle(int hObject);
		[DllImport("kernel32", EntryPoint = "GetDiskFreeSpace")]
		public static extern int GetDiskFreeSpace(string lpRootPathName, ref int lpSectorsPerCluster, ref int lpBytesPerSector, ref int lpNumberOfFreeClusters, ref int lpTotalNumberOfClusters);
		[DllImport("hhctrl.ocx", EntryPoint = "HtmlHelp")]
		public static extern int HtmlHelp(int hwndCaller, string pszFile, int uCommand, int dwData);

		/// <summary>
		/// GetProcAddress yields a raw IntPtr that Helper.GetDelegateForFunctionPointer can turn
		/// into a callable delegate, and that delegate is usable only while the module stays
		/// loaded, that is, until FreeLibrary releases it.
		/// </summary>
		[DllImport("kernel32")]
		public static extern IntPtr LoadLibrary(string librayName);

		[DllImport("kernel32")]
		public static extern IntPtr GetProcAddress(IntPtr hModule, string procedureName);

		[DllImport("kernel32")]
		public static extern bool FreeLibrary(IntPtr hModule);


		/// <summary>
		/// ExactSpelling stops the runtime from probing A/W suffixed names, which this export does
		/// not have.
		/// </summary>
		[DllImport("user32.dll", EntryPoint = "GetForegroundWindow", CharSet = CharSet.Auto, ExactSpelling = true)]
		public static extern IntPtr GetForegroundWindow();

		[DllImport("user32.dll", EntryPoint = "GetWindowThreadProcessId", CharSet = CharSet.Auto, SetLastError = true)]
		public static extern int GetWindowThreadProcessId(IntPtr handle, out int processId);

		/// <summary>
		/// Returns false when no window has focus, otherwise compares the process that owns the
		/// focused window with the current process id.
		/// </summary>
		public static bool ApplicationIsActivated()
		{
			var activatedHandle = GetForegroundWindow();

			if (activatedHandle == IntPtr.Zero)
			{
				return false;
			}

			int procId = Process.GetCurrentProcess().Id;
			int activeProcId;

			// The return value (the thread id) is ignored; only the out process id matters.
			GetWindowThreadProcessId(activatedHandle, out activeProcId);

			return activeProcId == procId;
		}

		// fonction de récupération de chaine depuis un INI

		[DllImport("kernel32", CharSet = CharSet.Unicode)]

		public static extern int GetPrivateProfileString(string lpApplicationName, string lpKeyName, string lpDefault, string lpReturnedString, int nSize, string lpFileName);
		// fonction de récupération d'entier depuis un INI

		[DllImport("kernel32")]
		public static extern int GetPrivateProfileInt(string lpApplicationName, string lpKeyName, int nDefault, string lpFileName);

		// fonction qui inscrit un valeur String dans un fichier INI

		[DllImport("kernel32")]

		public static extern int WritePrivateProfileString(string lpApplicationName, string lpKeyName, string lpString, string lpFileName);
    }

    internal static class Helper
    {
        /// <summary>
        /// The non-generic Marshal call returns Delegate, so the result is cast through object to
        /// reach TDelegate, which must be a delegate type for this to succeed.
        /// </summary>
        [System.Security.SecurityCritical]
        public static TDelegate GetDelegateForFunctionPointer<TDelegate>(IntPtr ptr)
        {
            // UnsafeMethods.Marshal.GetDelegateForFunctionPointer requiert un type de délégué personnalisé
            return (TDelegate)(object)Marshal.GetDelegateForFunctionPointer(ptr, typeof(TDelegate));
        }

        /// <summary>
        /// Matching uses "is", so subclasses of the listed types also count as critical; every
        /// other exception yields false.
        /// </summary>
        public static bool IsCriticalException(Exception ex)
        {
            return
                ex is NullReferenceException ||
                ex is StackOverflowException ||
                ex is OutOfMemoryException ||
                ex is System.Threading.ThreadAbortException ||
                ex is ExecutionEngineException ||
                ex is IndexOutOfRangeException ||
                ex is AccessViolationException;
        }
    }

	public static class Declare32Struct
	{
		public static short fsetatcurseur;

		// définition de constantes en rapport avec les API flic32c.dll
		// définition de constantes en rapport avec les API SESAM-VITALE
		public struct OFSTRUCT
		{
			public byte cBytes;
			public byte fFixedDisk;
			public short nErrCode;
			public short Reserved1;
			public short Reserved2;
			/// <summary>
			/// VBFixedArray takes an upper bound, so the array holds OFS_MAXPATHNAME + 1 elements
			/// once Initialize has run.
			/// </summary>
			[VBFixedArray(OFS_MAXPATHNAME)]
			public byte[] szPathName;

			//Pour initialiser le tableau de taille donnée
			public void Initialize()
			{
				// Allocates 129 bytes (indices 0 to 128), consistent with the upper bound given to
				// VBFixedArray.
				szPathName = new byte[OFS_MAXPATHNAME + 1];
			}
		}

		/// <summary>
		/// Passed by ref to CreateFile; the descriptor pointer is held as a plain int.
		/// </summary>
		public struct SECURITY_ATTRIBUTES
		{
			public int nLength;
			public int lpSecurityDescriptor;
			public int bInheritHandle;
		}

		public const int HH_DISPLAY_TOPIC = 0x0;
		public const int HH_HELP_CONTEXT = 0xF;
		public const short OFS_MAXPATHNAME = 128;
		public const int OF_READ = 0x0;
		/// <summary>
		/// 0x80000000 is above int.MaxValue, which is why this constant and CreateFile's access
		/// parameter are uint.
		/// </summary>
		public const uint GENERIC_READ = 0x80000000;
		public const int FILE_SHARE_READ = 0x1;
		public const short OPEN_EXISTING = 3;
		public const int FILE_ATTRIBUTE_NORMAL = 0x80;

		public static short typpar;
		public static bool soinsdentaires;
		public static float hauteur1liste;
		public static short devisepaiement;
		public static short devisetarif;
		public static string posteuro;
		public static short typemajbaseref;
		public static bool gestiontopm;
		public static bool testCNDA;
		public static bool gestionxml;

		// Modif septembre 2012 on passe le site internet du laboratoire dans les
		// en-têtes de Sésam Vitale pour pouvoir utiliser un de nos serveurs à distance pour les mises à jour
		public static string siteinternet;
		public static bool saisiedetaillee;
		public static bool retoursreglement;

	    public static int widentrsp;

		public static bool choixatencours;
	    public static bool moinsnumerique;

	    public const short coefkkckepav = 0x3C;
	    public const short coefzznpav = 0x46;

	    public static short abandonsortie;

		//fonction qui récupère le nom du processus qui a lancé le processus en cours

		public struct PROCESS_BASIC_INFORMATION
		{
			public IntPtr Reserved1;
			public IntPtr PebBaseAddress;

			[MarshalAs(UnmanagedType.ByValArray, SizeConst = 2)]
			public IntPtr[] Reserved2;
			public IntPtr UniqueProcessID;
			public IntPtr InheritedFromUniqueProcessId;
		}



		[DllImport("ntdll.dll", SetLastError = true)]
		public static extern int NtQueryInformationProcess(IntPtr handle, uint Processinformationclass, ref PROCESS_BASIC_INFORMATION ProcessInformation, int ProcessInformationLength, ref uint ReturnLength);

		/// <summary>
		/// Queries class 0 for the given handle and reads the parent id from
		/// InheritedFromUniqueProcessId. It returns true when that id still resolves to a running
		/// process and false when GetProcessById rejects it with ArgumentException.
		/// </summary>
		public static bool VerifierProcess(IntPtr Handle)
		{
			PROCESS_BASIC_INFORMATION PBI = new PROCESS_BASIC_INFORMATION();
			// The ByValArray field is sized to its SizeConst of 2 before the struct is marshaled
			// by ref.
			PBI.Reserved2 = new IntPtr[2];
			uint retLength = 0;
			int status = NtQueryInformationProcess(Handle, 0, ref PBI, System.Runtime.InteropServices.Marshal.SizeOf(typeof(PROCESS_BASIC_INFORMATION)), ref retLength);
			// Any nonzero status stops the check with an exception that carries that code.
			if (status != 0)
			{
				throw new System.ComponentModel.Win32Exception(status);

			}

			int pid = 0;
			try
			{
				var processBasicInfo = (PROCESS_BASIC_INFORMATION)PBI;
				// On a 64-bit process, ToInt32 throws if the pointer value exceeds int range, and
				// the catch below turns that into true.
				pid = processBasicInfo.InheritedFromUniqueProcessId.ToInt32();
			}
			catch (Exception)
			{
				return true;
			}

			try
			{
				if (Process.GetProcessById(pid) == null)
				{
					return false;

				}

			}
			catch (ArgumentException)
			{
				return false;
			}

			return true;
		}

		//fin de la fonction de récupération du nom du processus




		//début de la récupération du dossier windows

		[DllImport("shell32.dll", EntryPoint = "SHGetSpecialFolderPath", CharSet = CharSet.Auto)]
		private static extern int SHGetSpecialFolderPath(int hwndOwner, string lpszPath, int nFolder, int fCreate);

		/// <summary>
		/// Fills a 256-space buffer with the folder numbered dossier and keeps only the text before
		/// the first NUL the API writes.
		/// </summary>
		public static string GetSpecialFolderPath(int dossier, int hwnd)
		{
			string leChemin;
			leChemin = Strings.Space(256);
			int longueur;
			longueur = SHGetSpecialFolderPath(hwnd, leChemin, dossier, 0);
			leChemin = Strings.Left(leChemin, leChemin.IndexOf(Strings.Chr(0)));
			return leChemin;
		}

		[DllImport("kernel32", EntryPoint = "GetEnvironmentVariable", CharSet = CharSet.Auto)]
		private static extern int GetEnvironmentVariable(string lpName, string lpBuffer, int nSize);

		/// <summary>
		/// GetEnvironmentVariable returns the number of characters copied, so Left trims the
		/// 32000-space buffer to exactly that length. A result of 0 means the variable is unset,
		/// which triggers the fallback.
		/// </summary>
		public static string GetlocalappdataDir()
		{
			string Buffer;
			int result;
			// Create a buffer
			Buffer = Strings.Space(32000);
			// Get the environment variable
			result = GetEnvironmentVariable("LOCALAPPDATA", Buffer, 32000);
			// If there is a result, strip off the unused portion of the buffer and return the result in Function procedure's name
			if (result > 0)
			{
				return Strings.Left(Buffer, result);
			}
			else
			{
				// Falls back to GetSpecialFolderPath with folder id 28 and no owner window.
				return GetSpecialFolderPath(28, 0);
			}
		}

		public static string GetallusersprofileDir()
		{
			string Buffer;
			int result;
			// Create a buffer
			Buffer = Strings.Space(32000);
			// Get the environment variable
			result = GetEnvironmentVariable("ALLUSERSPROFILE", Buffer, 32000);
			// If there is a result, strip off the unused portion of the buffer and return the result in Function procedure's name
			if (result > 0)
			{
				return Strings.Left(Buffer, result);
			}
			else
			{
				// otherwise return a zero-length string
				return "";
			}
		}

		public static string GetProgramFilesDir()
		{
			return Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles);
		}

		/// <summary>
		/// Cuts the buffer at its first NUL, so "ab\0  " gives "ab". A NUL at index 0 or no NUL at
		/// all returns the whole buffer, and Buffer itself is not modified.
		/// </summary>
		public static string StringFromBuffer(ref string Buffer)
		{
			int l;

			string c = "";

			l = Buffer.IndexOf("\0");
			if (l > 0)
			{
				c = Strings.Left(Buffer, l);
			}
			else
			{
				c =Buffer;
			}
			return c;
		}

		// Return the path to the Windows directory
		public static string GetWindowsDir()
		{
			return Environment.GetFolderPath(Environment.SpecialFolder.Windows);
		}

		public static string GetWindowsSystemDir()
		{
			return Environment.GetFolderPath(Environment.SpecialFolder.System);
		}

			/// <summary>
			/// Compares the start of p case-insensitively against each placeholder, swaps the
			/// placeholder for a folder and appends the rest of p. For example, "%windows\Fonts"
			/// becomes GetWindowsDir() + "\Fonts". Each test reads p rather than chm, and no two
			/// prefixes overlap, so at most one branch applies; a p without a known prefix is
			/// returned unchanged.
			/// </summary>
			public static string Chemin(ref string p)
        {
            long b;

			string chm;
            string buf;
            chm = p;

            if (Strings.UCase(Strings.Left(p, 8)) == "%WINDOWS")
            {
                chm = GetWindowsDir();
                chm = chm + Strings.Right(p, Strings.Len(p) - 8);
            }
            if (Strings.UCase(Strings.Left(p, 7)) == "%SYSTEM")
            {
                chm = GetWindowsSystemDir();
                chm = chm + Strings.Right(p, Strings.Len(p) - 7);
            }
            if (Strings.UCase(Strings.Left(p, 13)) == "%PROGRAMFILES")
            {
                chm = GetProgramFilesDir();
                chm = chm + Strings.Right(p, Strings.Len(p) - 13);
            }
            if (Strings.UCase(Strings.Left(p, 16)) == "%ALLUSERSPROFILE")
            {
                chm = GetallusersprofileDir();
                chm = chm + Strings.Right(p, Strings.Len(p) - 16);
            }
            // "%APPDATA" maps to the local application data folder from GetlocalappdataDir.
            if (Strings.UCase(Strings.Left(p, 8)) == "%APPDATA")
            {
                chm = GetlocalappdataDir();
                chm = chm + Strings.Right(p, Strings.Len(p) - 8);
            }
            if (Strings.UCase(Strings.Left(p, 19)) == "%REPERTOIRETABLESRT")
            {
                buf = new string(' ', 255);
                // GetPrivateProfileString returns the count of characters written into buf, and
                // Substring keeps only those. Because "sesam.ini" has no directory, Windows looks
                // for it in the Windows directory, and a missing key gives the empty default and
                // so a 0 length.
                b = DeclareCS32.GetPrivateProfileString("SRT", "RepertoireTable", "", buf, 255, "sesam.ini");
                //redondance
                b = DeclareCS32.GetPrivateProfileString("SRT", "RepertoireTable", "", buf, 255, "sesam.ini");
                chm = buf.Substring(0, Convert.ToInt32(b));

                chm = chm + Strings.Right(p, Strings.Len(p) - 19);
            }
            // Same lookup as above, but it reads the RepertoireTable key from the STS section.
            if (Strings.UCase(Strings.Left(p, 19)) == "%REPERTOIRETABLESTS")
            {
                buf = new string(' ', 255);
                b = DeclareCS32.GetPrivateProfileString("STS", "RepertoireTable", "", buf, 255, "sesam.ini");
                chm = buf.Substring(0, Convert.ToInt32(b));
                chm = chm + Strings.Right(p, Strings.Len(p) - 19);
            }
            if (Strings.UCase(Strings.Left(p, 21)) == "%REPERTOIREVSTABLESRT")
            {
                buf = new string(' ', 255);
                b = DeclareCS32.GetPrivateProfileString("SRT", "RepertoireTable", "", buf, 255, "sesam.ini");
                chm = buf.Substring(0, Convert.ToInt32(b));
                // Mid(chm, 3) drops the drive letter and colon, so a configured "C:\Tables" plus
                // suffix "\x" becomes local app data + "\VirtualStore\Tables\x".
                chm = GetlocalappdataDir() + "\\VirtualStore" + Strings.Mid(chm, 3) + Strings.Right(p, Strings.Len(p) - 21);
            }
            if (Strings.UCase(Strings.Left(p, 21)) == "%REPERTOIREVSTABLESTS")
            {
                buf = new string(' ', 255);
                b = DeclareCS32.GetPrivateProfileString("STS", "RepertoireTable", "", buf, 255, "sesam.ini");
                chm = buf.Substring(0, Convert.ToInt32(b));
                chm = GetlocalappdataDir() + "\\VirtualStore" + Strings.Mid(chm, 3) + Strings.Right(p, Strings.Len(p) - 21);
            }
            return chm;
        }

        /// <summary>
        /// Resolves a destination in three ways: a leading "%" goes through Chemin, a colon as
        /// second character (for example "D:\x") is kept as an absolute path, and anything else
        /// such as "data\y" is appended to CommonServices.cheminInstanceApplication with a
        /// backslash.
        /// </summary>
        public static string getInstallPath(string destination)
        {
            string path = "";
            if (Strings.Left(destination, 1) == "%")
            { path = Chemin(ref destination); }
                else
            {
                if (Strings.Mid(destination, 2, 1) == ":")
                { path = destination; }
                else
                {
                    path = CommonServices.cheminInstanceApplication + "\\" + destination;
                }
            }
            return path;
        }
    }
}
