/*
 * Bridges managed callers to a native library loaded at run time: FISISV_InitLIB loads SSVW32.dll
 * and calls its SSV_InitLIB2, and each later operation looks up one export by name, turns it into
 * a delegate and calls it. Shared state lives in Fisisv: the library handle, one current FSE, one
 * current lot, and the result list that FISISV_RecupStruct reads by index. An FSE is begun, filled
 * block by block, then passed to a single finishing call that clears it. A lot follows the same
 * begin, fill and finish pattern. Native output buffers go back through LibererBlocs, which needs
 * the library still loaded, so FISISV_TermLIB comes last.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;
using System.Text;
using LordeRia;
using TraitementSydetiaCA;

namespace LordeRia
{
    /// <summary>
    /// Every member is static. The state they share is held in Fisisv, so calls from different
    /// places act on the same FSE, lot and result list.
    /// </summary>
    public static class CDC120
    {
        /// <summary>
        /// Hands the readiness check to Fisisv.InitInstance. Callers below turn a false result into
        /// -1, or into the version text "0".
        /// </summary>
        public static bool FISISV_InitInstance()
        {
            return Fisisv.InitInstance();
        }


        /// <summary>
        /// Returns Fisisv.CPT_VERSION as text. If the instance cannot be initialised it returns the
        /// literal "0", and callers can tell the two cases apart only by that value.
        /// </summary>
        public static string FISISV_VersionNumber()
        {
            if (!Fisisv.InitInstance())
                return "0";

            return Convert.ToString(Fisisv.CPT_VERSION);
        }

        /// <summary>
        /// Follows a size-query convention. The text is 20 characters long, so a bufferSize of 21
        /// or more sets buffer and returns 20. A size from 1 to 20 returns -2 and leaves buffer
        /// untouched. Zero or a negative size returns -1.
        /// </summary>
        public static long FISISV_VersionString(ref string buffer, long bufferSize)
        {
            long size = "Version 4.00/32 bits".Length;
            if (bufferSize <= 0) { return (-1); }
            // One position beyond the text length is required, so a bufferSize exactly equal to
            // the 20 characters is still refused with -2.
            if (bufferSize < (size + 1)) { return (-2); }
            buffer = "Version 4.00/32 bits";
            return (size);
        }

        /// <summary>
        /// On .NET Framework this attribute lets the catch blocks below receive corrupted-state
        /// exceptions, such as an access violation raised inside the native library, instead of the
        /// process being torn down.
        /// </summary>
        [HandleProcessCorruptedStateExceptions, System.Security.SecurityCritical]
        public static ushort FISISV_InitLIB()
        {
            // The return codes are mixed. The method returns 1 when the DLL file is absent, and 0
            // when loading or resolving fails or an exception is caught. Otherwise it returns
            // whatever SSV_InitLIB2 returns, so 0 and 1 from this method do not come only from the
            // native code.
            if (!File.Exists(Fisisv.repdll + "SSVW32.dll"))
            {
                Tools.printLog("Fichier " + Fisisv.repdll + "SSVW32.dll Non présent");
                return 1;
            }
            Tools.printLog("Chargement de la lib SSV : " + Fisisv.repdll + "SSVW32.dll" + "\n" + " avec sesam.ini " + Fisisv.sesamini);
            try
            {
                // Every GetProcAddress in this class searches the handle stored in
                // Fisisv.hDll_SSV. The handle stays loaded until FISISV_SSV_TermLIB frees it.
                Fisisv.hDll_SSV = DeclareCS32.LoadLibrary(Fisisv.repdll + "SSVW32.dll");

                if (Fisisv.hDll_SSV == IntPtr.Zero)
                {
                    Tools.printLog("Chargement de la lib SSV impossible ?");
                    return 0;
                }
            }
            catch (Exception m)
            {
                Tools.printLog("Chargement de la lib SSV impossible : " + "\n" + m.Message);
                return 0;
            }

            Tools.printLog("Chargement de la fonction SSV_InitLIB2 de la lib SSV");
            try
            {
                //Recherche de la fonction dans la dll :
                IntPtr remotePtr = DeclareCS32.GetProcAddress(Fisisv.hDll_SSV, "SSV_InitLIB2");
                // When the export is missing, the library stays loaded and the method reports 0,
                // the same value as a load failure.
                if (remotePtr == IntPtr.Zero)
                {
                    Tools.printLog("Chargement de la fonction SSV_InitLIB2 de la lib SSV impossible ? return null ");
                    return 0;
                }

                Tools.printLog("GetDelegateForFunctionPointer");
                // The delegate calls straight into the export. Fisisv.sesamini is marshalled as
                // its only string argument, and the native ushort result becomes this method's
                // return value.
                SSV_InitLIB2 func = (SSV_InitLIB2)Marshal.GetDelegateForFunctionPointer(remotePtr, typeof(SSV_InitLIB2));

                Tools.printLog("fonc = " + func);
                Tools.printLog("fonc(Fisisv.sesamini) : " + Fisisv.sesamini);

                return func(Fisisv.sesamini);
            }
            catch (Exception e)
            {
                // The message joins the exception text, its stack trace and one level of inner
                // exception message. It is written to the log and to the console before 0 is
                // returned.
                string mess = e.Message + "\n" + e.StackTrace;
                if (e.InnerException != null)
                {
                    mess = mess + "\n" + e.InnerException.Message;
                }
                Tools.printLog(mess);
                Console.WriteLine("Error: " + mess);
                return 0;
            }
        }

        /// <summary>
        /// Does nothing and returns 0 unless Fisisv.initialise is set. Otherwise the result is the
        /// code returned by SSV_TermLIB.
        /// </summary>
        public static long FISISV_SSV_TermLIB()
        {
            long fctresult = 0;
            if (Fisisv.initialise)
            {
                Tools.printLog("FISISV_SSV_TermLIB");
                try
                {
                    //Recherche de la fonction dans la dll :
                    IntPtr remotePtr = DeclareCS32.GetProcAddress(Fisisv.hDll_SSV, "SSV_TermLIB");

                    //Création du delegate correspondant à la fonction:
                    SSV_TermLIB fonc = (SSV_TermLIB)Marshal.GetDelegateForFunctionPointer(remotePtr, typeof(SSV_TermLIB));

                    //appel de la fonction:
                    fctresult = fonc();
                }
                finally
                {
                    // The finally block runs even when the native call throws, so the library
                    // handle is released and zeroed in both cases. An exception still propagates
                    // past the next line, which leaves initialise unchanged.
                    DeclareCS32.FreeLibrary(Fisisv.hDll_SSV);
                    Fisisv.hDll_SSV = IntPtr.Zero;
                }
                // Once the flag is cleared, a second call returns 0 without touching the library
                // until the flag is set again.
                Fisisv.initialise = false; //réinitialise après fermeture pour permettre de refaire une demande de CV
            }

            return fctresult;
        }

        /// <summary>
        /// Gives the same result as FISISV_SSV_TermLIB and adds no steps of its own.
        /// </summary>
        public static long FISISV_TermLIB()
        {
            return FISISV_SSV_TermLIB();
        }

        /// <summary>
        /// Reads a card of type Fisisv.TYPE_CARTEVITALE through FISISV_SSV.PRIVE_LireCarte. It
        /// passes no CPS reader and the fixed holder code "0", then maps the result through
        /// Tools.TrapFISISVError.
        /// </summary>
        public static int FISISV_LireCarteVITALE(string readerVIT, string currentDate, string prescriptionDate)
        {
            return (Tools.TrapFISISVError(FISISV_SSV.PRIVE_LireCarte(Fisisv.TYPE_CARTEVITALE, null, readerVIT, currentDate, prescriptionDate, "0")));
        }

        /// <summary>
        /// Returns -1 if the instance is not ready. The CPS read passes both reader names and the
        /// holder code but no dates.
        /// </summary>
        public static int FISISV_LireCartePS(string readerCPS, string readerVIT, string cardholderCode)
        {
            if (!FISISV_InitInstance())
                return (-1);

            return (Tools.TrapFISISVError(FISISV_SSV.PRIVE_LireCarte(Fisisv.TYPE_CARTEPS, readerCPS, readerVIT, null, null, cardholderCode)));
        }
        /// <summary>
        /// Produces the same serialised structure as FISISV_RecupStruct, but as bytes. Because it
        /// starts from an empty string, the padding step adds nothing, and each character is cast
        /// to one byte.
        /// </summary>
        public static long FISISV_RecupStruct_bt(long lIndex, out List<byte> pBuf, long lBuf)
        {

            string pBuf1 = "";
            long fisisv_recupstruct = FISISV_RecupStruct(lIndex, ref pBuf1, lBuf);

            //le retour de l'api contient des lettre accentuées - il est codé en UTF8 ou autre //System.Text.Encoding.UTF8.GetBytes ne le convertit pas
            // on force donc l 'encodage à la main

            byte[] temp = pBuf1.ToCharArray().Select(b => (byte)b).ToArray();
            pBuf = new List<byte>(temp);
            return fisisv_recupstruct;
        }
        /// <summary>
        /// Serialises result structure lIndex into pBuf as a six-digit zero-padded type number,
        /// then each field preceded by "&lt;#F&gt;", then one closing "&lt;#F&gt;". It returns the
        /// type number through Tools.TrapFISISVError, and lBuf is the capacity checked before each
        /// append. Example: type 3 with fields "A" and "BC" gives
        /// "000003&lt;#F&gt;A&lt;#F&gt;BC&lt;#F&gt;", whose length is 6 + 5 + 6 + 4 = 21, so lBuf
        /// must be at least 21.
        /// </summary>
        public static int FISISV_RecupStruct(long lIndex, ref string pBuf, long lBuf)
        {
            // The incoming string's length is captured before pBuf is replaced, because the result
            // is later padded with spaces to this width. pBuf must not be null, since Length is
            // read here.
            int bufsize = pBuf.Length;

            long charcount, charcount2;
            int i;
            Databloc block;
            string strtemp = "";

            // A zero or negative capacity is refused before the structure index is even looked up.
            if (lBuf <= 0)
                return (Tools.TrapFISISVError((int)Fisisv.RET.INVALID_BUFFER_SIZE));

            // Keeps the invalid-index code when no structure exists at lIndex. In that case pBuf
            // is left as passed in, apart from the padding and re-decoding at the end.
            long typenum = (int)Fisisv.RET.INVALIDSTRUCTINDEX;
            string pBuf2;
            int j;
            block = Fisisv.GetStruct((int)lIndex);

            if (block != null)
            {
                block.DebugDisplay("Structure récupérée", false);
                typenum = block.GetNumType();
                // Six characters are needed for the type number alone. This check runs only when a
                // structure was found.
                if (lBuf < 6)
                    return (Tools.TrapFISISVError((int)Fisisv.RET.BUFFER_TOO_SMALL));
                pBuf = "";
                pBuf = string.Format("{0:000000}", block.GetNumType());
                pBuf2 = pBuf;

                for (i = 0, charcount = 6; i < block.GetFieldsCount(); i++)
                {
                    strtemp = block.GetField(i);
                    // Length after adding this field and its separator. If it exceeds lBuf, the
                    // method returns BUFFER_TOO_SMALL, and pBuf keeps the text appended so far.
                    charcount2 = charcount + strtemp.Length + ("<#F>").Length;
                    if (charcount2 > lBuf)
                        return (Tools.TrapFISISVError((int)Fisisv.RET.BUFFER_TOO_SMALL));
                    pBuf = pBuf + "<#F>";
                    pBuf = pBuf + strtemp;
                    pBuf2 = pBuf2 + "<#F>";
                    pBuf2 = pBuf2 + strtemp;
                    charcount = charcount2;
                }
                // Room for the closing separator is checked separately. A buffer that fits every
                // field but not these final four characters still fails.
                charcount2 = charcount + ("<#F>").Length;
                if (charcount2 > lBuf)
                    return (Tools.TrapFISISVError((int)Fisisv.RET.BUFFER_TOO_SMALL));
                pBuf = pBuf + "<#F>";
                pBuf2 = pBuf2 + "<#F>";
                charcount = charcount2;

                for (j = 0; j < charcount; j++)
                {
                    pBuf = pBuf.Remove(j, 1).Insert(j, pBuf2[j].ToString());
                }
            }

            // PadRight only lengthens a shorter string and never truncates. A result longer than
            // the incoming string keeps its full length.
            pBuf = pBuf.PadRight(bufsize, ' ');
            // Each char becomes its low byte, and those bytes are decoded again with
            // Encoding.Default. Characters stored one byte per char are turned back into text in
            // that encoding.
            byte[] temp = pBuf.ToCharArray().Select(b => (byte)b).ToArray();

            pBuf = Encoding.Default.GetString(temp);

            return Tools.TrapFISISVError(typenum);
        }

        /// <summary>
        /// Uses the same char-to-low-byte cast as the rest of this class to turn one-byte-per-char
        /// strings into buffers for the native calls.
        /// </summary>
        public static byte[] getBytesFromString(string pBuffer)
        {
            return pBuffer.ToCharArray().Select(b => (byte)b).ToArray();
        }

        //{------------------------------------------------------------------------------}
        //{  FISISV_LireConfiguration : permet l'initialisation du blocage des cartes    }
        //{ 																			   }
        //{  Description du fonctionnement										       }
        //{  -----------------------															}
        //{  cette fonction déclenche un appel a la fonction SSV_LireConfig				}
        //{  utilisée pour permettre l'initialisation des serrures CPS et Vitale.					}
        //**************************************************************************************

        public static long FISISV_LireConfiguration()
        {
            ushort ssv_lireconfiguration = 0;
            long fisisv_lireconfiguration = 0;
            IntPtr pZDataOut = IntPtr.Zero;
            uint lBufSize = 0;
            int i;
            Databloc block;

            // Returns -1 when the instance is not ready. SSV_LireConfig then sets pZDataOut to a
            // buffer on the native side and lBufSize to its length.
            if (!FISISV_InitInstance())
                return (-1);

            // TrapSSVError is called with 0 as a gate. The native function is looked up and called
            // only when that call returns 0.
            if (FISISV_SSV.TrapSSVError(0) == 0)
            {
                //Recherche de la fonction dans la dll :
                IntPtr remotePtr = DeclareCS32.GetProcAddress(Fisisv.hDll_SSV, "SSV_LireConfig");

                //Création du delegate correspondant à la fonction:
                SSV_LireConfig fonc = (SSV_LireConfig)Marshal.GetDelegateForFunctionPointer(remotePtr, typeof(SSV_LireConfig));

                //appel de la fonction:
                ssv_lireconfiguration = fonc(ref pZDataOut, ref lBufSize);

                // On success, the previous result list is cleared and refilled with the blocks
                // parsed from the native buffer. On failure, the list is emptied and the native
                // code becomes the result.
                if (FISISV_SSV.TrapSSVError(ssv_lireconfiguration) == 0)
                {
                    //Effacement du buffer en sortie:
                    Fisisv.ClearStruct();
                    // Walks the buffer block by block: each Databloc starts at offset i, and i
                    // advances by that block's length. For blocks of 40 and 25 bytes in a 65-byte
                    // buffer, i goes 0, 40, 65 and stops.
                    for (i = 0; i < lBufSize;)
                    {
                        //Ajout de la structure au buffer en sortie:
                        block = new Databloc(pZDataOut, lBufSize, i);
                        Fisisv.AddStruct(block);
                        block.DebugDisplay("Bloc en sortie", false);
                        i += (int)block.GetBlocLen();
                    }
                    fisisv_lireconfiguration = 0;
                }
                else
                {
                    Fisisv.ClearStruct();
                    fisisv_lireconfiguration = ssv_lireconfiguration;
                }
            }
            else
            {
                fisisv_lireconfiguration = ssv_lireconfiguration;
            }

            // Reached on every path through the method. LibererBlocs ignores a zero pointer, so
            // nothing is released when the native call never produced a buffer.
            LibererBlocs(pZDataOut);

            return Tools.TrapFISISVError(fisisv_lireconfiguration);
        }

        //{------------------------------------------------------------------------------}
        //{  FISISV_CommencerFSE : Initialise une FSE.							       }
        //{ 																			   }
        //{  Description du fonctionnement											       }
        //{  -----------------------														   }
        //{  cette fonction initialise une FSE en effacant la SST associée. 				}
        //**************************************************************************************

        public static long FISISV_CommencerFSE()
        {
            // Replaces whatever FSE was current with a fresh, empty CFse, so blocks added before
            // this call are dropped. The completion and finishing calls below depend on this FSE
            // existing.
            Fisisv.ClearFse();
            Fisisv.AddFse(new CFse());

            return 0;
        }

        //{------------------------------------------------------------------------------}
        //{  FISISV_CommencerLot :Initialise un Lot.									   }
        //{ 																			   }
        //{  Description du fonctionnement										       }
        //{  -----------------------															}
        //{  cette fonction initialise un Lot d'envoi en effacant la StructureLot associé. }
        //**************************************************************************************

        public static long FISISV_CommencerLot()
        {
            // Applies the same pattern to lots: the previous lot is dropped, and an empty CLot
            // becomes current for FISISV_CompleterLot.
            Fisisv.ClearLot();
            Fisisv.AddLot(new CLot());

            return 0;
        }

        //{------------------------------------------------------------------------------}
        //{  FISISV_CompleterFSE : élève d'une FSE un bloc de donnée.		     	   }
        //{ 																			   }
        //{  Description du fonctionnement					     						   }
        //{  -----------------------											   }
        //{  cette fonction élève le bloc de données pGroupeFSE à la fin de la SST.		   }
        //**************************************************************************************

        public static long FISISV_CompleterFSE(string pGroupeFSE, long lBufLen)
        {
            Databloc block;
            CFse fse;

            // Without a current FSE the block is refused with BADSEQUENCE, so FISISV_CommencerFSE
            // must be called first.
            fse = Fisisv.GetFse();
            if (fse == null)
                return (Tools.TrapFISISVError((int)Fisisv.RET.BADSEQUENCE));

            if (string.IsNullOrEmpty(pGroupeFSE))
                return (Tools.TrapFISISVError((int)Fisisv.RET.BAD_STRUCT));
            // Ten characters is the shortest text that can hold a six-digit type and one
            // separator. Empty or shorter input is refused with BAD_STRUCT.
            if (pGroupeFSE.Length < (6 + "<#F>".Length))
                return (Tools.TrapFISISVError((int)Fisisv.RET.BAD_STRUCT));
            // The text is encoded with Encoding.Default and each resulting byte is stored as one
            // char. This gives the one-byte-per-char form that the later char-to-byte casts rely
            // on. The length check above counts characters before this encoding.
            block = Tools.PRIVE_SSVBuffer2Databloc(new string(Encoding.Default.GetBytes(pGroupeFSE).Select(b => (char)b).ToArray()), lBufLen);

            // Only a block that fails to parse is refused here. Unlike FISISV_CompleterFSE_bt, a
            // block whose type parses as 0 is accepted.
            if (block == null)
            {
                block = null;
                return (Tools.TrapFISISVError((int)Fisisv.RET.BAD_STRUCTTYPE));
            }
            // The FSE now holds the block. GetDataInBuf later concatenates the FSE's groups by
            // index to build the input of the finishing calls.
            block.DebugDisplay("Bloc ajouté à la FSE", false);
            fse.AddGroup(block);

            return 0;
        }

        //{------------------------------------------------------------------------------}
        //{  FISISV_CompleterFSE : élève d'une FSE un bloc de donnée.		     	   }
        //{  Description du fonctionnement					     						   }
        //{  -----------------------											   }
        //{  cette fonction élève le bloc de données pGroupeFSE à la fin de la SST.		   }
        //**************************************************************************************

        public static long FISISV_CompleterFSE_bt(byte[] pGroupeFSE, long lBufLen)
        {
            Databloc block;
            CFse fse;

            fse = Fisisv.GetFse();
            if (fse == null)
                return (Tools.TrapFISISVError((int)Fisisv.RET.BADSEQUENCE));

            if (pGroupeFSE == null)
                return (Tools.TrapFISISVError((int)Fisisv.RET.BAD_STRUCT));
            if (pGroupeFSE.Length < (6 + "<#F>".Length))
                return (Tools.TrapFISISVError((int)Fisisv.RET.BAD_STRUCT));
            // The bytes are widened to chars one by one without any encoding step, so they reach
            // the parser unchanged.
            block = Tools.PRIVE_SSVBuffer2Databloc(new string(pGroupeFSE.Select(b => (char)b).ToArray()), lBufLen);

            // A block that cannot be parsed, or whose type parses as 0, is refused with -6.
            if (block == null || block.GetNumType() == 0)
            {
                block = null;
                return (Tools.TrapFISISVError((int)Fisisv.RET.BAD_STRUCTTYPE));
            }
            block.DebugDisplay("Bloc ajouté à la FSE", false);
            fse.AddGroup(block);

            return 0;
        }

        //{------------------------------------------------------------------------------}
        //{  FISISV_CompleterLot : élève d'un Lot un bloc de donnée.		     	      }
        //{  Description du fonctionnement					     						  }
        //{  -----------------------											  }
        //{  cette fonction élève le bloc de données pGroupeLot à la fin de la SST.		  }
        //**************************************************************************************

        public static long FISISV_CompleterLot_bt(byte[] pStructLot, long lBufLen)
        {
            Databloc block;
            CLot lot;

            lot = Fisisv.GetLot();
            if (lot == null)
                return (Tools.TrapFISISVError((int)Fisisv.RET.BADSEQUENCE));

            if (pStructLot == null)
                return (Tools.TrapFISISVError((int)Fisisv.RET.BAD_STRUCT));
            if (pStructLot.Length < (6 + "<#F>".Length))
                return (Tools.TrapFISISVError((int)Fisisv.RET.BAD_STRUCT));
            // The byte array goes straight to the byte[] overload of PRIVE_SSVBuffer2Databloc,
            // without the char widening the FSE methods use.
            block = Tools.PRIVE_SSVBuffer2Databloc(pStructLot, lBufLen);
            long typestruct;
            // A block that fails to parse is mapped to type 0, so the single test below refuses it
            // along with unaccepted types.
            if (block == null) { typestruct = 0; } else { typestruct = block.GetNumType(); }
            // Because && binds tighter than ||, the test means: type 0, or a type outside the
            // accepted set 6, 7, 8, 11, 15, 16, 86, 87, 88, 91, 150 and 160. Any such block is
            // refused with BAD_STRUCTTYPE, and nothing is added to the lot.
            if ((typestruct == 0) ||
                (typestruct != 8) &&
                (typestruct != 6) &&
                (typestruct != 7) &&
                (typestruct != 11) &&
                (typestruct != 91) &&
                (typestruct != 15) &&
                (typestruct != 16) &&
                (typestruct != 150) &&
                (typestruct != 87) &&
                (typestruct != 88) &&
                (typestruct != 86) &&
                (typestruct != 160))
            {
                return (Tools.TrapFISISVError((int)Fisisv.RET.BAD_STRUCTTYPE));
            }
            block.DebugDisplay("Bloc ajouté au lot", false);

            // Accepted blocks are stored in the lot. FISISV_SSV_TerminerLot and
            // FISISV_SSV_SignerLotCPS later read them back by index.
            lot.AddStruct(block);

            return 0;
        }

        /// <summary>
        /// String form of FISISV_CompleterLot_bt. The text is encoded with Encoding.Default and
        /// widened one byte per char, then checked against the same accepted type set.
        /// </summary>
        public static long FISISV_CompleterLot(string pStructLot, long lBufLen)
        {
            Databloc block;
            CLot lot;

            lot = Fisisv.GetLot();
            if (lot == null)
                return (Tools.TrapFISISVError((int)Fisisv.RET.BADSEQUENCE));

            if (string.IsNullOrEmpty(pStructLot))
                return (Tools.TrapFISISVError((int)Fisisv.RET.BAD_STRUCT));
            if (pStructLot.Length < (6 + "<#F>".Length))
                return (Tools.TrapFISISVError((int)Fisisv.RET.BAD_STRUCT));
            block = Tools.PRIVE_SSVBuffer2Databloc(new string(Encoding.Default.GetBytes(pStructLot).Select(b => (char)b).ToArray()), lBufLen);
            long typestruct;
            if (block == null) { typestruct = 0; } else { typestruct = block.GetNumType(); }
            // Uses the same precedence as the byte version: type 0, or any type outside the listed
            // set, is refused with BAD_STRUCTTYPE.
            if ((typestruct == 0) ||
                (typestruct != 8) &&
                (typestruct != 6) &&
                (typestruct != 7) &&
                (typestruct != 11) &&
                (typestruct != 91) &&
                (typestruct != 15) &&
                (typestruct != 16) &&
                (typestruct != 150) &&
                (typestruct != 87) &&
                (typestruct != 88) &&
                (typestruct != 86) &&
                (typestruct != 160))
            {
                return (Tools.TrapFISISVError((int)Fisisv.RET.BAD_STRUCTTYPE));
            }
            block.DebugDisplay("Bloc ajouté au lot", false);

            lot.AddStruct(block);

            return 0;
        }

        //{------------------------------------------------------------------------------}
        //{  FISISV_TerminerLot : termine le Lot en cours en ajoutant le bloc final.	   }
        //{ 																			   }
        //{  Description du fonctionnement						           				}
        //{  -----------------------															}
        //{  cette fonction termine le lot en cours par l'ajout du bloc de fin	,			}
        //**************************************************************************************

        public static long FISISV_SSV_TerminerLot()
        {
            // Formats the current lot in one native call. Each stored block is concatenated into a
            // single input flux, except blocks of types 150 and 160, whose field 1 values are
            // gathered into one extra block appended at the end. Once a lot exists, the output is
            // parsed into the result list, native output buffers are released and the lot is
            // cleared, whatever the outcome.
            ushort ssv_terminerlot = 0;
            long fisisv_terminerlot = 0;
            ushort i;
            // Thirty slots are prepared for input sizes and pointers and for output sizes and
            // pointers. Only slot 0 of the inputs is filled below.
            short nbFlux = 30;
            ulong[] tailleFlux = new ulong[30];
            IntPtr[] pData_FluxIn = new IntPtr[30];
            short nbZDataOut = 30;
            int[] ZDataOut = new int[30];
            // Two unmanaged tables of 30 pointer-sized slots that SSV_FormaterLot writes into.
            // pZDataOut receives the output sizes, read back as 32-bit ints. pZDonneesSortie_2
            // receives the output buffer pointers.
            IntPtr pZDataOut = Marshal.AllocHGlobal(30 * IntPtr.Size);
            IntPtr[] pZDonneesSortie = new IntPtr[30];
            IntPtr pZDonneesSortie_2 = Marshal.AllocHGlobal(30 * IntPtr.Size);
            for (i = 0; i < nbFlux; i++)
            {
                tailleFlux[i] = 0;
                pData_FluxIn[i] = IntPtr.Zero;
            }
            //on nettoi les sorties
            for (i = 0; i < nbZDataOut; i++)
            {
                ZDataOut[i] = 0;
                pZDonneesSortie[i] = IntPtr.Zero;
            }
            int nbblocs;
            ushort type = 0;
            Databloc block;
            CLot lot;
            string pDataIn = "";
            string AssuAmoDataIn = "";
            lot = Fisisv.GetLot();
            // Without a current lot, BADSEQUENCE is returned before anything is sent.
            if (lot == null)
                return (Tools.TrapFISISVError((int)Fisisv.RET.BADSEQUENCE));
            nbblocs = lot.GetStructsCount();
            for (i = 0; i < nbblocs; i++)
            {
                block = lot.GetStruct(i);
                // The type of the gathered block is set by whichever of types 150 and 160 comes
                // first: 9 if a 150 block did, 89 if a 160 block did. Example: blocks of type 6,
                // type 150 with field 1 "X" and type 160 with field 1 "Y" produce the type-6 block
                // followed by a type-9 block whose one field is "XY".
                if (block.GetNumType() == 150)//si c est une situation
                {
                    AssuAmoDataIn = AssuAmoDataIn + block.GetField(1);
                    if (type == 0)
                        type = 9;
                }
                else if (block.GetNumType() == 160)//depuis la version 2114 / BON 1.25 / Recup assu sociale Lot non série
                {
                    AssuAmoDataIn = AssuAmoDataIn + block.GetField(1);
                    if (type == 0)
                        type = 89;
                }
                else
                {
                    // Other blocks go into flux 0 as their calculated text, and their lengths add
                    // up to the size sent for that flux.
                    tailleFlux[0] += block.GetBlocLen();
                    pDataIn = pDataIn + block.GetCalculatedBloc();

                }

            }
            //ajout du bloc assu_amo
            Databloc tempBlocAssuAmo = new Databloc(type);
            tempBlocAssuAmo.AddField(AssuAmoDataIn);
            tailleFlux[0] += tempBlocAssuAmo.GetBlocLen();
            pDataIn = pDataIn + tempBlocAssuAmo.GetCalculatedBloc();
            // Only flux 0 carries data, so one flux is announced to the native call.
            nbFlux = 1;
            if (FISISV_SSV.TrapSSVError(0) == 0)
            {
                if (nbFlux > 1)
                {
                    fisisv_terminerlot = -8;
                }
                else
                {
                    // The concatenated text becomes one byte per char and is copied into unmanaged
                    // memory. The address of that copy goes into slot 0 of the input pointer
                    // table.
                    byte[] tempdataIn = pDataIn.ToCharArray().Select(b => (byte)b).ToArray();
                    //on alloue un buffer d'entree
                    pData_FluxIn[0] = Marshal.AllocHGlobal(tempdataIn.Length);//on alloue
                    Marshal.Copy(tempdataIn, 0, pData_FluxIn[0], tempdataIn.Length);//Copie des donnees
                    // When Options/AffichageBlocsLot in the fisisv32 INI file is non-zero, the
                    // input is walked block by block for the debug log. Otherwise no parsing
                    // happens here.
                    if (DeclareCS32.GetPrivateProfileInt("Options", "AffichageBlocsLot", 0, structures_publiques_generales.fisisv32ini) != 0)
                    {
                        for (uint j = 0; j < tailleFlux[0];)
                        {
                            Databloc STRUCT_TMP = new Databloc(pDataIn, (int)j);
                            STRUCT_TMP.DebugDisplay("Bloc en entrée de FISISV_TerminerLot", true);
                            j += STRUCT_TMP.GetBlocLen();
                        }
                    }

                    // The 30-entry pointer table is copied to unmanaged memory because the
                    // delegate takes it as one IntPtr. The sizes are passed as a ulong array,
                    // which the marshaller hands over as a pointer to 64-bit values.
                    IntPtr SSV_FormaterLot_pData_FluxIn = Marshal.AllocHGlobal(IntPtr.Size * pData_FluxIn.Length);
                    Marshal.Copy(pData_FluxIn, 0, SSV_FormaterLot_pData_FluxIn, pData_FluxIn.Length);

                    //Recherche de la fonction dans la dll :
                    IntPtr remotePtr = DeclareCS32.GetProcAddress(Fisisv.hDll_SSV, "SSV_FormaterLot");

                    //Création du delegate correspondant à la fonction:
                    SSV_FormaterLot fonc = (SSV_FormaterLot)Marshal.GetDelegateForFunctionPointer(remotePtr, typeof(SSV_FormaterLot));

                    //appel de la fonction:
                    ssv_terminerlot = fonc(nbFlux, SSV_FormaterLot_pData_FluxIn, tailleFlux, ref nbZDataOut, pZDonneesSortie_2, pZDataOut);

                    // After the call, nbZDataOut holds the number of outputs written. The sizes
                    // and pointers are copied back from the unmanaged tables into managed arrays.
                    Marshal.Copy(pZDataOut, ZDataOut, 0, ZDataOut.Length);
                    Marshal.Copy(pZDonneesSortie_2, pZDonneesSortie, 0, pZDonneesSortie.Length);

                    // The input copies are freed as soon as the native call returns, before its
                    // result is examined.
                    Marshal.FreeHGlobal(pData_FluxIn[0]);

                    Marshal.FreeHGlobal(SSV_FormaterLot_pData_FluxIn);
                    if (FISISV_SSV.TrapSSVError(ssv_terminerlot) == 0)
                    {
                        //Effacement du buffer sortie
                        Fisisv.ClearStruct();
                        // Only one output flux is parsed. More than one gives -8, with the result
                        // list already cleared.
                        if (nbZDataOut > 1)
                        {
                            fisisv_terminerlot = -8;
                        }
                        else
                        {
                            // Parses output flux 0. Each block starts at offset j inside the
                            // buffer of ZDataOut[0] bytes, and j advances by that block's length.
                            for (uint j = 0; j < ZDataOut[0];)
                            {
                                //Ajout de la structure au buffer en sortie:
                                block = new Databloc(pZDonneesSortie[0], (uint)ZDataOut[0], (int)j);
                                Fisisv.AddStruct(block);
                                block.DebugDisplay("Bloc en sortie", false);
                                j = j + block.GetBlocLen();
                            }
                        }
                    }
                    else
                    {
                        Fisisv.ClearStruct();
                        fisisv_terminerlot = ssv_terminerlot;
                    }
                }
            }
            else fisisv_terminerlot = ssv_terminerlot;

            //Libération du buffer en sortie
            if (pZDonneesSortie != null)
            {
                // Each output pointer, up to the count the native call reported, goes back through
                // LibererBlocs, which skips zero pointers.
                for (i = 0; i < nbZDataOut; i++)
                {
                    LibererBlocs(pZDonneesSortie[i]);
                }
            }

            // The lot is dropped on every path that reaches this line, so a new
            // FISISV_CommencerLot is needed before the next lot.
            Fisisv.ClearLot();
            return Tools.TrapFISISVError(fisisv_terminerlot);
        }

        //{------------------------------------------------------------------------------}
        //{  FISISV_ChiffrerFacture : Termine une facture après le calcul de clé.		   }
        //{ 																			   }
        //{  Description du fonctionnement						           				}
        //{  -----------------------															}
        //{  cette fonction termine une facture supprimant la SST en mémoire.				}
        //***************************************************************************************

        public static long FISISV_SSV_ChiffrerFacture()
        {
            // Sends the current FSE to SSV_ChiffrerFacture and replaces the result list with the
            // blocks it returns. The FSE is cleared at the end whatever the outcome, so each FSE
            // goes through one finishing call.
            ushort ssv_chiffrefacture = 0;
            long fisisv_chiffrefacture = 0;
            uint nMerr;
            IntPtr pZDataOut = IntPtr.Zero;
            string pDataIn = "";
            // Collects the FSE's blocks into one string and sums their lengths. With no current
            // FSE, the string stays empty and the length stays 0.
            GetDataInBuf(ref pDataIn, out nMerr);
            if (FISISV_SSV.TrapSSVError(0) == 0)
            {
                // Walks the input blocks for the debug log, and displays them only when
                // Options/AffichageBlocsFSE is set.
                AfficheBlocsDebug(pDataIn, nMerr);
                uint tailleDataOutILot = 0;

                //Recherche de la fonction dans la dll :
                byte[] pZDonneesEntreeBy = pDataIn.ToCharArray().Select(b => (byte)b).ToArray();

                IntPtr remotePtr = DeclareCS32.GetProcAddress(Fisisv.hDll_SSV, "SSV_ChiffrerFacture");

                //Création du delegate correspondant à la fonction:
                SSV_ChiffrerFacture fonc = (SSV_ChiffrerFacture)Marshal.GetDelegateForFunctionPointer(remotePtr, typeof(SSV_ChiffrerFacture));

                //appel de la fonction:
                ssv_chiffrefacture = fonc(pZDonneesEntreeBy, nMerr, ref pZDataOut, ref tailleDataOutILot);

                // Codes from 0xFE01 to 0xFEFF, and 0xE410, pass this test before TrapSSVError is
                // consulted, because || short-circuits. Their output is parsed as on success, but
                // the code itself is kept as the result. Any other code gets its output parsed
                // only when TrapSSVError returns 0, and the result is then 0.
                if ((ssv_chiffrefacture >= 0xFE01 && ssv_chiffrefacture <= 0xFEFF) || ssv_chiffrefacture == 0xE410 || FISISV_SSV.TrapSSVError(ssv_chiffrefacture) == 0)
                {
                    Fisisv.ClearStruct();
                    //Copie du résultat en sortie :
                    for (uint j = 0; j < tailleDataOutILot;)
                    {
                        Databloc STRUCT_TMP = new Databloc(pZDataOut, tailleDataOutILot, (int)j);
                        Fisisv.AddStruct(STRUCT_TMP);
                        STRUCT_TMP.DebugDisplay("Bloc en sortie", false);
                        j = j + STRUCT_TMP.GetBlocLen();
                    }
                    if (ssv_chiffrefacture == 0xE410 || (ssv_chiffrefacture >= 0xFE01 && ssv_chiffrefacture <= 0xFEFF))
                    {
                        fisisv_chiffrefacture = ssv_chiffrefacture; //retour prendre en compte
                    }



                }
                else
                {
                    // The result list is cleared on this branch too, so no blocks from an earlier
                    // call remain, and the native code is returned.
                    Fisisv.ClearStruct();
                    fisisv_chiffrefacture = ssv_chiffrefacture;
                }

            }
            else fisisv_chiffrefacture = ssv_chiffrefacture;

            // The native output buffer is released and the FSE dropped on every path, including
            // failure.
            LibererBlocs(pZDataOut);
            Fisisv.ClearFse();

            return Tools.TrapFISISVError(fisisv_chiffrefacture);
        }

        //{------------------------------------------------------------------------------}
        //{  FISISV_SignerFactureVitale : Termine une facture après le calcul de clé.	   }
        //{ 																			   }
        //{  Description du fonctionnement						           				}
        //{  -----------------------															}
        //{  cette fonction termine une facture supprimant la SST en mémoire.				}
        //***************************************************************************************

        public static long FISISV_SSV_SignerFactureVitale(string pLecteurSV)
        {
            // A null reader name is rejected with an exception rather than a return code, before
            // any state is touched.
            if (pLecteurSV is null) { throw new ArgumentNullException(nameof(pLecteurSV)); }

            ushort ssv_chiffrefacturevitale = 0;
            long fisisv_chiffrefacturevitale = 0;
            IntPtr pZDataOut = IntPtr.Zero;
            string pDataIn = "";
            uint lBufSize;
            GetDataInBuf(ref pDataIn, out lBufSize);
            if (FISISV_SSV.TrapSSVError(0) == 0)
            {
                AfficheBlocsDebug(pDataIn, lBufSize);

                //Recherche de la fonction dans la dll :

                byte[] pZDonneesEntreeBy = pDataIn.ToCharArray().Select(b => (byte)b).ToArray();

                uint lBufSizeOut = 0;

                IntPtr remotePtr = DeclareCS32.GetProcAddress(Fisisv.hDll_SSV, "SSV_SignerFactureVitale");

                //Création du delegate correspondant à la fonction:
                SSV_SignerFactureVitale fonc = (SSV_SignerFactureVitale)Marshal.GetDelegateForFunctionPointer(remotePtr, typeof(SSV_SignerFactureVitale));

                //appel de la fonction:
                ssv_chiffrefacturevitale = fonc(pLecteurSV, pZDonneesEntreeBy, lBufSize, ref pZDataOut, ref lBufSizeOut);

                // Uses the same result rule as FISISV_SSV_ChiffrerFacture. The special codes and a
                // TrapSSVError success both lead to parsing the output, but only the special codes
                // are returned as they came.
                if ((ssv_chiffrefacturevitale >= 0xFE01 && ssv_chiffrefacturevitale <= 0xFEFF) || ssv_chiffrefacturevitale == 0xE410 || FISISV_SSV.TrapSSVError(ssv_chiffrefacturevitale) == 0)
                {
                    Databloc block;
                    //Effacement du buffer en sortie:
                    Fisisv.ClearStruct();
                    //Copie du résultat en sortie :
                    for (uint i = 0; i < lBufSizeOut;)
                    {
                        block = new Databloc(pZDataOut, lBufSizeOut, (int)i);
                        Fisisv.AddStruct(block);
                        block.DebugDisplay("Bloc en sortie", false);
                        i += block.GetBlocLen();
                    }

                    if (ssv_chiffrefacturevitale == 0xE410 || (ssv_chiffrefacturevitale >= 0xFE01 && ssv_chiffrefacturevitale <= 0xFEFF))
                    {
                        fisisv_chiffrefacturevitale = ssv_chiffrefacturevitale; //retour prendre en compte
                    }



                }
                else
                {
                    Fisisv.ClearStruct();
                    fisisv_chiffrefacturevitale = ssv_chiffrefacturevitale;
                }

            }
            else fisisv_chiffrefacturevitale = ssv_chiffrefacturevitale;

            LibererBlocs(pZDataOut);
            // As with the other finishing calls, the FSE is consumed here even when the native
            // call failed.
            Fisisv.ClearFse();

            return Tools.TrapFISISVError(fisisv_chiffrefacturevitale);
        }


        //{------------------------------------------------------------------------------}
        //{  FISISV_CalculerHashFactureAssure : Termine une facture après le calcul de clé.	   }
        //{ 																			   }
        //{  Description du fonctionnement						           				}
        //{  -----------------------															}
        //{  cette fonction termine une facture supprimant la SST en mémoire.				}
        //***************************************************************************************

        public static long FISISV_SSV_CalculerHashFactureAssure(string numSerie)
        {
            // numSerie is the native call's first string argument. Null is refused up front with
            // an exception.
            if (numSerie is null) { throw new ArgumentNullException(nameof(numSerie)); }

            ushort ssv_calculerHashFactureAssure = 0;
            long fisisv_calculerHashFactureAssure = 0;
            IntPtr pZDataOut = IntPtr.Zero;
            string pDataIn = "";
            uint lBufSize;
            GetDataInBuf(ref pDataIn, out lBufSize);
            if (FISISV_SSV.TrapSSVError(0) == 0)
            {
                AfficheBlocsDebug(pDataIn, lBufSize);

                //Recherche de la fonction dans la dll :

                byte[] pZDonneesEntreeBy = pDataIn.ToCharArray().Select(b => (byte)b).ToArray();

                uint lBufSizeOut = 0;

                IntPtr remotePtr = DeclareCS32.GetProcAddress(Fisisv.hDll_SSV, "SSV_CalculerHashFactureAssure");

                //Création du delegate correspondant à la fonction:
                SSV_CalculerHashFactureAssure fonc = (SSV_CalculerHashFactureAssure)Marshal.GetDelegateForFunctionPointer(remotePtr, typeof(SSV_CalculerHashFactureAssure));

                //appel de la fonction:
                ssv_calculerHashFactureAssure = fonc(numSerie, pZDonneesEntreeBy, lBufSize, ref pZDataOut, ref lBufSizeOut);


                // Special codes keep their value as the result after their output is parsed. Any
                // other accepted code leaves the result at 0.
                if ((ssv_calculerHashFactureAssure >= 0xFE01 && ssv_calculerHashFactureAssure <= 0xFEFF) || ssv_calculerHashFactureAssure == 0xE410 || FISISV_SSV.TrapSSVError(ssv_calculerHashFactureAssure) == 0)
                {
                    Fisisv.ClearStruct();
                    //Copie du résultat en sortie :
                    for (uint i = 0; i < lBufSizeOut;)
                    {
                        Databloc block = new Databloc(pZDataOut, lBufSizeOut, (int)i);
                        Fisisv.AddStruct(block);
                        block.DebugDisplay("Bloc en sortie", false);
                        i += block.GetBlocLen();
                    }

                    if (ssv_calculerHashFactureAssure == 0xE410 || (ssv_calculerHashFactureAssure >= 0xFE01 && ssv_calculerHashFactureAssure <= 0xFEFF))
                    {
                        fisisv_calculerHashFactureAssure = ssv_calculerHashFactureAssure; //retour prendre en compte
                    }

                }
                else
                {
                    Fisisv.ClearStruct();
                    fisisv_calculerHashFactureAssure = ssv_calculerHashFactureAssure;
                }

            }
            else fisisv_calculerHashFactureAssure = ssv_calculerHashFactureAssure;

            LibererBlocs(pZDataOut);
            Fisisv.ClearFse();

            return Tools.TrapFISISVError(fisisv_calculerHashFactureAssure);
        }


        //{------------------------------------------------------------------------------}
        //{  FISISV_AjouterSignatureAssureFacture: Ajoute une structure de signature assuré au fichier de signature pour une FSE}
        //{ 																			   }
        //{  Description du fonctionnement						           				}
        //{  -----------------------															}
        //{  cette fonction termine une facture supprimant la SST en mémoire.				}
        //***************************************************************************************

        public static long FISISV_SSV_AjouterSignatureAssureFacture()
        {
            ushort ssv_ajoutsignature = 0;
            long fisisv_ajoutsignature = 0;

            IntPtr pZDataOut = IntPtr.Zero;
            string pDataIn = "";
            uint lBufSize;
            // Unlike the other finishing calls, this one sends no reader name or card argument,
            // only the concatenated FSE blocks and their summed length.
            GetDataInBuf(ref pDataIn, out lBufSize);
            if (FISISV_SSV.TrapSSVError(0) == 0)
            {
                AfficheBlocsDebug(pDataIn, lBufSize);

                byte[] pZDonneesEntreeBy = pDataIn.ToCharArray().Select(b => (byte)b).ToArray();
                uint lBufSizeOut = 0;

                IntPtr remotePtr = DeclareCS32.GetProcAddress(Fisisv.hDll_SSV, "SSV_AjouterSignatureAssureFacture");

                //Création du delegate correspondant à la fonction:
                SSV_AjouterSignatureAssureFacture fonc = (SSV_AjouterSignatureAssureFacture)Marshal.GetDelegateForFunctionPointer(remotePtr, typeof(SSV_AjouterSignatureAssureFacture));

                //appel de la fonction:
                ssv_ajoutsignature = fonc(pZDonneesEntreeBy, lBufSize, ref pZDataOut, ref lBufSizeOut);

                // The output is parsed and the result chosen by the same rule as in the other
                // finishing calls.
                if ((ssv_ajoutsignature >= 0xFE01 && ssv_ajoutsignature <= 0xFEFF) || ssv_ajoutsignature == 0xE410 || FISISV_SSV.TrapSSVError(ssv_ajoutsignature) == 0)
                {
                    Databloc block;
                    Fisisv.ClearStruct();
                    //Copie du résultat en sortie :
                    for (uint i = 0; i < lBufSizeOut;)
                    {
                        block = new Databloc(pZDataOut, lBufSizeOut, (int)i);
                        Fisisv.AddStruct(block);
                        block.DebugDisplay("Bloc en sortie", false);
                        i += block.GetBlocLen();
                    }
                    if (ssv_ajoutsignature == 0xE410 || (ssv_ajoutsignature >= 0xFE01 && ssv_ajoutsignature <= 0xFEFF))
                    {
                        fisisv_ajoutsignature = ssv_ajoutsignature; //retour prendre en compte
                    }

                }
                else
                {
                    Fisisv.ClearStruct();
                    fisisv_ajoutsignature = ssv_ajoutsignature;
                }

            }
            else fisisv_ajoutsignature = ssv_ajoutsignature;

            LibererBlocs(pZDataOut);
            Fisisv.ClearFse();

            return Tools.TrapFISISVError(fisisv_ajoutsignature);
        }


        //{------------------------------------------------------------------------------}
        //{  FISISV_SignerFactureCPS : Termine une facture après le calcul de clé.		   }
        //{ 																			   }
        //{  Description du fonctionnement						           				}
        //{  -----------------------															}
        //{  cette fonction termine une facture supprimant la SST en mémoire.				}
        //***************************************************************************************

        public static long FISISV_SSV_SignerFactureCPS(string lecteurCPS, string lecteurSV, string codePorteur, byte nologSituation)
        {
            // The two reader names, the holder code and nologSituation are passed through
            // unchanged ahead of the FSE input. Output and result handling match the other
            // finishing calls.
            ushort ssv_chiffrefacturecps = 0;
            long fisisv_chiffrefacturecps = 0;

            IntPtr pZDataOut = IntPtr.Zero;
            string pDataIn = "";
            uint lBufSize;
            GetDataInBuf(ref pDataIn, out lBufSize);
            if (FISISV_SSV.TrapSSVError(0) == 0)
            {
                AfficheBlocsDebug(pDataIn, lBufSize);

                byte[] pZDonneesEntreeBy = pDataIn.ToCharArray().Select(b => (byte)b).ToArray();
                uint lBufSizeOut = 0;

                IntPtr remotePtr = DeclareCS32.GetProcAddress(Fisisv.hDll_SSV, "SSV_SignerFactureCPS");

                //Création du delegate correspondant à la fonction:
                SSV_SignerFactureCPS fonc = (SSV_SignerFactureCPS)Marshal.GetDelegateForFunctionPointer(remotePtr, typeof(SSV_SignerFactureCPS));

                //appel de la fonction:
                ssv_chiffrefacturecps = fonc(lecteurCPS, lecteurSV, codePorteur, nologSituation, pZDonneesEntreeBy, lBufSize, ref pZDataOut, ref lBufSizeOut);
                // The special codes keep their value, other accepted codes give 0, and a failure
                // returns the native code with the result list emptied.
                if ((ssv_chiffrefacturecps >= 0xFE01 && ssv_chiffrefacturecps <= 0xFEFF) || ssv_chiffrefacturecps == 0xE410 || FISISV_SSV.TrapSSVError(ssv_chiffrefacturecps) == 0)
                {
                    Fisisv.ClearStruct();
                    //Copie du résultat en sortie :
                    for (uint i = 0; i < lBufSizeOut;)
                    {
                        Databloc block = new Databloc(pZDataOut, lBufSizeOut, (int)i);
                        Fisisv.AddStruct(block);
                        block.DebugDisplay("Bloc en sortie", false);
                        i += block.GetBlocLen();
                    }

                    if (ssv_chiffrefacturecps == 0xE410 || (ssv_chiffrefacturecps >= 0xFE01 && ssv_chiffrefacturecps <= 0xFEFF))
                    {
                        fisisv_chiffrefacturecps = ssv_chiffrefacturecps; //retour prendre en compte
                    }

                }
                else
                {
                    Fisisv.ClearStruct();
                    fisisv_chiffrefacturecps = ssv_chiffrefacturecps;
                }

            }
            else fisisv_chiffrefacturecps = ssv_chiffrefacturecps;

            LibererBlocs(pZDataOut);
            Fisisv.ClearFse();

            return Tools.TrapFISISVError(fisisv_chiffrefacturecps);
        }

        //{------------------------------------------------------------------------------}
        //{  FISISV_FormaterFactures : Formate le message de retour pour la facturation. }
        //{ 																			   }
        //{  Description du fonctionnement						           				}
        //{  -----------------------															}
        //{  cette fonction termine une facture supprimant la SST en mémoire.				}
        //***************************************************************************************

        public static long FISISV_SSV_FormaterFactures(long lFactureACreer, long lModeSecurisation, byte typeFlux)
        {
            ushort ssv_formatefacture = 0;
            long fisisv_formatefacture = 0;
            char modeSecu, factureACreer;
            IntPtr pZDataOut = IntPtr.Zero;
            // Each long becomes a character by adding '0', so 0 to 9 give the digits '0' to '9';
            // lModeSecurisation 3 gives '3'. Values outside 0 to 9 give other characters, for
            // example 10 gives ':'.
            modeSecu = (char)(lModeSecurisation + '0');
            factureACreer = (char)(lFactureACreer + '0');

            string pDataIn = "";
            uint lBufSize;
            GetDataInBuf(ref pDataIn, out lBufSize);
            if (FISISV_SSV.TrapSSVError(0) == 0)
            {

                AfficheBlocsDebug(pDataIn, lBufSize);

                byte[] pZDonneesEntreeBy = pDataIn.ToCharArray().Select(b => (byte)b).ToArray();
                uint lBufSizeOut = 0;

                IntPtr remotePtr = DeclareCS32.GetProcAddress(Fisisv.hDll_SSV, "SSV_FormaterFactures");

                //Création du delegate correspondant à la fonction:
                SSV_FormaterFactures fonc = (SSV_FormaterFactures)Marshal.GetDelegateForFunctionPointer(remotePtr, typeof(SSV_FormaterFactures));

                //appel de la fonction:
                ssv_formatefacture = fonc(factureACreer, modeSecu, typeFlux, pZDonneesEntreeBy, lBufSize, ref pZDataOut, ref lBufSizeOut);

                // The result list is refilled from the native output for the special codes and for
                // a TrapSSVError success alike.
                if ((ssv_formatefacture >= 0xFE01 && ssv_formatefacture <= 0xFEFF) || ssv_formatefacture == 0xE410 || FISISV_SSV.TrapSSVError(ssv_formatefacture) == 0)
                {
                    Fisisv.ClearStruct();
                    //Copie du résultat en sortie :
                    for (uint i = 0; i < lBufSizeOut;)
                    {
                        Databloc block = new Databloc(pZDataOut, lBufSizeOut, (int)i);
                        Fisisv.AddStruct(block);
                        block.DebugDisplay("Bloc en sortie", false);
                        i += block.GetBlocLen();
                    }
                    if (ssv_formatefacture == 0xE410 || (ssv_formatefacture >= 0xFE01 && ssv_formatefacture <= 0xFEFF))
                    {
                        fisisv_formatefacture = ssv_formatefacture; //retour prendre en compte
                    }

                }
                else
                {
                    Fisisv.ClearStruct();
                    fisisv_formatefacture = ssv_formatefacture;
                }

            }
            else fisisv_formatefacture = ssv_formatefacture;

            LibererBlocs(pZDataOut);
            Fisisv.ClearFse();

            return Tools.TrapFISISVError(fisisv_formatefacture);
        }

        //{------------------------------------------------------------------------------}
        //{  FISISV_SSV_SignerLot                                                        }
        //{ 																			   }
        //{  Description du fonctionnement						           				}
        //{  -----------------------															}
        //{  cette fonction signe le lot en cours puis le supprime de la mémoire.			}
        //***************************************************************************************

        public static long FISISV_SSV_SignerLotCPS(string pLecteurCPS, string pLecteurSV, string pCodePorteur, byte noLogSituation)
        {
            // Signs the current lot in one native call and fills the result list with the returned
            // blocks. Unlike FISISV_SSV_TerminerLot, each lot block is concatenated as it is, with
            // no regrouping of types 150 and 160. Once a lot exists, it is cleared at the end.
            ushort ssv_envoilot = 0;
            long fisisv_envoilot = 0;
            int i;
            short nbFlux = 30;  //MAX_ZDATA
            uint[] tailleFlux = new uint[30];
            IntPtr[] pData_FluxIn = new IntPtr[30];
            short nbZDataOut = 30; //MAX_ZDATA
            uint[] tailleFluxSortie = new uint[30];
            IntPtr[] pZDataOut = new IntPtr[30];

            IntPtr pZDataOut2 = IntPtr.Zero;
            for (i = 0; i < nbFlux; i++)
            {
                tailleFlux[i] = 0;
                pData_FluxIn[i] = IntPtr.Zero;
            }
            //on nettoi les sorties
            for (i = 0; i < nbZDataOut; i++)
            {
                tailleFluxSortie[i] = 0;
                pZDataOut[i] = IntPtr.Zero;
            }
            int nbblocs;
            Databloc block;
            CLot lot;
            // An unmanaged block of 30 pointer slots is allocated and its address kept in
            // pZDataOut2Alloue. SSV_SignerLotCPS receives pZDataOut2 by reference and can
            // overwrite it with the address of a buffer on the native side.
            pZDataOut2 = Marshal.AllocHGlobal(IntPtr.Size * pZDataOut.Length);
            IntPtr pZDataOut2Alloue = pZDataOut2;
            string pDataIn = "";
            lot = Fisisv.GetLot();
            if (lot == null)
                return (Tools.TrapFISISVError((int)Fisisv.RET.BADSEQUENCE));
            nbblocs = lot.GetStructsCount();
            for (i = 0; i < nbblocs; i++)
            {
                block = lot.GetStruct(i);
                tailleFlux[0] += block.GetBlocLen();
                pDataIn = pDataIn + block.GetCalculatedBloc();
            }

            nbFlux = 1;

            if (FISISV_SSV.TrapSSVError(0) == 0)
            {
                if (nbFlux > 1)
                {
                    fisisv_envoilot = -8;
                }
                else
                {
                    byte[] pZDonneesEntreeBy = pDataIn.ToCharArray().Select(b => (byte)b).ToArray();

                    Databloc STRUCT_TMP;
                    uint j = 0;
                    // The input is re-parsed in every case to find block boundaries. The INI
                    // option only decides whether each block is displayed.
                    int affichage = DeclareCS32.GetPrivateProfileInt("Options", "AffichageBlocsLot", 0, structures_publiques_generales.fisisv32ini);
                    while (j < tailleFlux[0])
                    {
                        STRUCT_TMP = new Databloc(pDataIn, (int)j);
                        if (affichage != 0)
                            STRUCT_TMP.DebugDisplay("Bloc en entrée de FISISV_SSV_SignerLotCPS", true);
                        j += STRUCT_TMP.GetBlocLen();
                    }

                    uint tailleFluxSortie2 = 0;

                    IntPtr remotePtr = DeclareCS32.GetProcAddress(Fisisv.hDll_SSV, "SSV_SignerLotCPS");

                    //Création du delegate correspondant à la fonction:
                    SSV_SignerLotCPS fonc = (SSV_SignerLotCPS)Marshal.GetDelegateForFunctionPointer(remotePtr, typeof(SSV_SignerLotCPS));

                    //appel de la fonction:
                    ssv_envoilot = fonc(pLecteurCPS, pLecteurSV, pCodePorteur, noLogSituation, nbFlux, pZDonneesEntreeBy, tailleFlux[0], ref nbZDataOut, ref pZDataOut2, ref tailleFluxSortie2);

                    if (FISISV_SSV.TrapSSVError(ssv_envoilot) == 0)
                    {
                        j = 0;
                        //Effacement du buffer en sortie:
                        Fisisv.ClearStruct();
                        //Copie du résultat en sortie :
                        if (nbZDataOut > 1)
                        {
                            fisisv_envoilot = -8;
                        }
                        else
                        {
                            // Output blocks are read from the buffer pZDataOut2 points to after
                            // the call, using the length returned in tailleFluxSortie2.
                            while (j < tailleFluxSortie2)
                            {
                                //Ajout de la structure au buffer en sortie:
                                STRUCT_TMP = new Databloc(pZDataOut2, tailleFluxSortie2, (int)j);
                                Fisisv.AddStruct(STRUCT_TMP);
                                STRUCT_TMP.DebugDisplay("Bloc en sortie", false);
                                j = j + STRUCT_TMP.GetBlocLen();
                            }
                        }
                    }
                    else
                    {
                        Fisisv.ClearStruct();
                        fisisv_envoilot = ssv_envoilot;
                    }
                }
            }
            else fisisv_envoilot = ssv_envoilot;

            //Libération du buffer en sortie
            Marshal.FreeHGlobal(pZDataOut2Alloue);
            // The locally allocated block has just been freed. If the native call replaced the
            // pointer, the new address is a buffer on the native side and goes back through
            // LibererBlocs.
            if (pZDataOut2 != pZDataOut2Alloue)
            {
                LibererBlocs(pZDataOut2);
            }

            // The lot is dropped whatever the outcome.
            Fisisv.ClearLot();
            return Tools.TrapFISISVError(fisisv_envoilot);
        }

        //{------------------------------------------------------------------------------}
        //{  FISISV_TraduireARL :                                                        }
        //{ 																			   }
        //{  Description du fonctionnement						           				}
        //{  -----------------------															}
        //{  cette fonction traduit le bloc ARL fourni et place le résultat en sortie.		}
        //***************************************************************************************

        public static long FISISV_TraduireARL(string pBuffer30, long lBuf30Len)
        {

            // Sends one block, parsed from pBuffer30, to SSV_TraduireARL as a single input flux.
            // It then reads the returned sizes and pointers from two 30-slot unmanaged tables and
            // replaces the result list with the parsed output blocks.
            ushort ssv_traduirearl = 0;
            long fisisv_traduirearl = 0;
            short nbFlux = 30; //MAX_ZDATA
            IntPtr[] pData_FluxIn = new IntPtr[30];
            ulong[] tailleFlux = new ulong[30];
            IntPtr pZDataOut = IntPtr.Zero;
            IntPtr pZDataOut_2 = Marshal.AllocHGlobal(30 * IntPtr.Size);
            IntPtr pZDonneesSortie_2 = Marshal.AllocHGlobal(30 * IntPtr.Size);

            // Empty input, or input shorter than ten characters, is refused before any parsing.
            if (string.IsNullOrEmpty(pBuffer30))
                return (Tools.TrapFISISVError((int)Fisisv.RET.BAD_STRUCT));
            if (pBuffer30.Length < (6 + "<#F>".Length))
                return (Tools.TrapFISISVError((int)Fisisv.RET.BAD_STRUCT));

            Databloc block;
            string tmpStr = "";
            tailleFlux[0] = 0;
            block = Tools.PRIVE_SSVBuffer2Databloc(pBuffer30, lBuf30Len);
            if (block == null)
                return (Tools.TrapFISISVError((int)Fisisv.RET.BAD_STRUCTTYPE));
            tailleFlux[0] += block.GetBlocLen();
            tmpStr += block.GetCalculatedBloc();

            byte[] tempdataIn = tmpStr.ToCharArray().Select(b => (byte)b).ToArray();
            //on alloue un buffer d'entree
            pData_FluxIn[0] = Marshal.AllocHGlobal(tempdataIn.Length);//on alloue
            Marshal.Copy(tempdataIn, 0, pData_FluxIn[0], tempdataIn.Length);//Copie des donnees

            // The size sent for flux 0 is replaced by the character count of the calculated text.
            // That count is also the byte count of the copied input, since each char became one
            // byte.
            tailleFlux[0] = (uint)tmpStr.Length;


            nbFlux = 1;

            if (FISISV_SSV.TrapSSVError(0) == 0)
            {
                if (nbFlux > 1)
                {
                    fisisv_traduirearl = -8;
                }
                else
                {
                    uint j = 0;
                    while (j < tailleFlux[0])
                    {
                        // Walks the input block by block only for the debug log, over the same
                        // size that the native call receives.
                        Databloc STRUCT_TMP = new Databloc(tmpStr, (int)j);
                        STRUCT_TMP.DebugDisplay("Bloc en entrée", false);
                        j += STRUCT_TMP.GetBlocLen();
                    }
                    IntPtr SSV_TraduireARL_pData_FluxIn = Marshal.AllocHGlobal(IntPtr.Size * pData_FluxIn.Length);

                    Marshal.Copy(pData_FluxIn, 0, SSV_TraduireARL_pData_FluxIn, pData_FluxIn.Length);

                    IntPtr remotePtr = DeclareCS32.GetProcAddress(Fisisv.hDll_SSV, "SSV_TraduireARL");

                    //Création du delegate correspondant à la fonction:
                    SSV_TraduireARL fonc = (SSV_TraduireARL)Marshal.GetDelegateForFunctionPointer(remotePtr, typeof(SSV_TraduireARL));

                    //appel de la fonction:
                    ssv_traduirearl = fonc(nbFlux, SSV_TraduireARL_pData_FluxIn, tailleFlux, pZDonneesSortie_2, pZDataOut_2);
                    Marshal.FreeHGlobal(pData_FluxIn[0]);
                    Marshal.FreeHGlobal(SSV_TraduireARL_pData_FluxIn);
                    if (FISISV_SSV.TrapSSVError(ssv_traduirearl) == 0)
                    {
                        j = 0;
                        //Effacement du buffer sortie
                        Fisisv.ClearStruct();


                        int[] tailleFlux_2 = new int[30];
                        // Only the first nbFlux entries are copied back: the sizes as 32-bit ints
                        // and the output pointers as pointer-sized values.
                        Marshal.Copy(pZDataOut_2, tailleFlux_2, 0, nbFlux);

                        IntPtr[] pZDonneesSortie_3 = new IntPtr[30];//MAXZDATA
                        Marshal.Copy(pZDonneesSortie_2, pZDonneesSortie_3, 0, nbFlux);
                        // Each output flux is parsed block by block by offset within its own
                        // buffer, advancing by each block's length.
                        for (int h = 0; h < nbFlux; h++)
                        {
                            while (j < tailleFlux_2[h])
                            {
                                //Ajout de la structure au buffer en sortie:
                                block = new Databloc(pZDonneesSortie_3[h], (uint)tailleFlux_2[h], (int)j);
                                Fisisv.AddStruct(block);
                                block.DebugDisplay("Bloc en sortie", false);
                                j = j + block.GetBlocLen();
                            }
                        }
                    }
                    else
                    {
                        Fisisv.ClearStruct();
                        fisisv_traduirearl = ssv_traduirearl;
                    }
                }
            }
            else fisisv_traduirearl = ssv_traduirearl;

            //Libération du buffer en sortie
            LibererBlocs(pZDataOut);

            return Tools.TrapFISISVError(fisisv_traduirearl);
        }


        //{------------------------------------------------------------------------------}
        //{  FISISV_FormaterFichier :                                                    }
        //{ 																			   }
        //{  Description du fonctionnement						           				}
        //{  -----------------------															}
        //{  cette fonction formate un fichier à partir des trois blocs fournis.			}
        //***************************************************************************************

        public static long FISISV_FormaterFichier(string pBuffer10, long lBuf10Len, string pBuffer12, long lBuf12Len, string pBuffer14, long lBuf14Len)
        {
            // Builds one input from three blocks, parsed in the fixed order pBuffer10, pBuffer12,
            // pBuffer14. It sends that input to SSV_FormaterFichier and replaces the result list
            // with the returned blocks, without using the FSE or the lot.
            ushort ssv_formateFichier = 0;
            long fisisv_formateFichier = 0;

            IntPtr pZDataOut = IntPtr.Zero;
            uint lBufSizeOut = 0;
            uint tailleDataIn;
            Databloc block;

            // All three texts must be non-empty and at least ten characters long. A single bad
            // text refuses the whole call with BAD_STRUCT.
            if (string.IsNullOrEmpty(pBuffer10) || string.IsNullOrEmpty(pBuffer12) || string.IsNullOrEmpty(pBuffer14))
                return (Tools.TrapFISISVError((int)Fisisv.RET.BAD_STRUCT));
            if ((pBuffer10.Length < (6 + "<#F>".Length)) || (pBuffer12.Length < (6 + "<#F>".Length)) || (pBuffer14.Length < (6 + "<#F>".Length)))
                return (Tools.TrapFISISVError((int)Fisisv.RET.BAD_STRUCT));

            string pDataIn = "";
            tailleDataIn = 0;
            // Each text is parsed in turn and its calculated form appended. A parse failure on any
            // of them returns BAD_STRUCTTYPE before the native call, leaving the result list as it
            // was.
            block = Tools.PRIVE_SSVBuffer2Databloc(pBuffer10, lBuf10Len);
            if (block == null)
                return (Tools.TrapFISISVError((int)Fisisv.RET.BAD_STRUCTTYPE));
            tailleDataIn += block.GetBlocLen();
            pDataIn += block.GetCalculatedBloc();
            block = Tools.PRIVE_SSVBuffer2Databloc(pBuffer12, lBuf12Len);
            if (block == null)
                return (Tools.TrapFISISVError((int)Fisisv.RET.BAD_STRUCTTYPE));
            tailleDataIn += block.GetBlocLen();
            pDataIn += block.GetCalculatedBloc();
            block = Tools.PRIVE_SSVBuffer2Databloc(pBuffer14, lBuf14Len);
            if (block == null)
                return (Tools.TrapFISISVError((int)Fisisv.RET.BAD_STRUCTTYPE));
            tailleDataIn += block.GetBlocLen();
            pDataIn += block.GetCalculatedBloc();
            if (FISISV_SSV.TrapSSVError(0) == 0)
            {
                uint j = 0;
                while (j < tailleDataIn)
                {
                    block = new Databloc(pDataIn, (int)j);
                    block.DebugDisplay("Bloc en entrée", false);
                    j += block.GetBlocLen();
                }
                byte[] pZDonneesEntreeBy = pDataIn.ToCharArray().Select(b => (byte)b).ToArray();

                IntPtr remotePtr = DeclareCS32.GetProcAddress(Fisisv.hDll_SSV, "SSV_FormaterFichier");

                //Création du delegate correspondant à la fonction:
                SSV_FormaterFichier fonc = (SSV_FormaterFichier)Marshal.GetDelegateForFunctionPointer(remotePtr, typeof(SSV_FormaterFichier));

                //appel de la fonction:
                ssv_formateFichier = fonc(pZDonneesEntreeBy, tailleDataIn, ref pZDataOut, ref lBufSizeOut);
                // On success the result stays 0. On failure the result list is cleared and the
                // native code returned.
                if (FISISV_SSV.TrapSSVError(ssv_formateFichier) == 0)
                {
                    //Effacement du buffer en sortie:
                    Fisisv.ClearStruct();
                    //Copie du résultat en sortie :
                    for (uint i = 0; i < lBufSizeOut;)
                    {
                        Databloc STRUCT_TMP = new Databloc(pZDataOut, lBufSizeOut, (int)i);
                        Fisisv.AddStruct(STRUCT_TMP);
                        STRUCT_TMP.DebugDisplay("Bloc en sortie", false);
                        i = i + STRUCT_TMP.GetBlocLen();
                    }
                }
                else
                {
                    Fisisv.ClearStruct();
                    fisisv_formateFichier = ssv_formateFichier;
                }

            }
            else fisisv_formateFichier = ssv_formateFichier;
            //Libération du buffer en sortie

            LibererBlocs(pZDataOut);

            return Tools.TrapFISISVError(fisisv_formateFichier);

        }

        //{------------------------------------------------------------------------------}
        //{  GetDataInBuf : extrait les données correspondant à la Fse en mémoire ou en   }
        //{  concaténe plusieurs selon le mode appelé  									}
        //***************************************************************************************

        public static long GetDataInBuf(ref string pBuf, out uint tailleDataIn)
        {
            // Appends to pBuf rather than replacing it, so callers start from an empty string.
            // tailleDataIn is the sum of the block lengths, not pBuf's length. Example: groups of
            // 30 and 12 bytes give tailleDataIn 42, with their calculated texts concatenated in
            // index order.
            CFse fse;
            tailleDataIn = 0;
            fse = Fisisv.GetFse();
            // With no current FSE, the size is already 0 and pBuf is left as passed. BADSEQUENCE
            // then goes back through TrapFISISVError.
            if (fse == null)
                return (Tools.TrapFISISVError((int)Fisisv.RET.BADSEQUENCE));
            int i;
            Databloc block;
            int nombloc = fse.GetGroupsCount();
            for (i = 0; i < nombloc; i++)
            {
                block = fse.GetGroup(i);
                tailleDataIn = tailleDataIn + block.GetBlocLen();
                pBuf = pBuf + block.GetCalculatedBloc();
            }
            return 0;
        }

        //******************************************************************************************
        //{  	AfficheBlocsDebug		: Affiche en debug les blocs de la FSE/Lot		  		}
        //******************************************************************************************	
        public static void AfficheBlocsDebug(string pZDataIn, uint tailleDataIn)
        {
            Databloc block;
            int ret;
            uint i = 0;
            // Options/AffichageBlocsFSE in the fisisv32 INI file decides only whether blocks are
            // displayed. The walk over tailleDataIn bytes happens either way.
            ret = DeclareCS32.GetPrivateProfileInt("Options", "AffichageBlocsFSE", 0, structures_publiques_generales.fisisv32ini);
            while (i < tailleDataIn)
            {
                block = new Databloc(pZDataIn, (int)i);
                if (ret != 0)
                    block.DebugDisplay("Bloc en entrée de FISISV_TerminerFSE", true);
                i += block.GetBlocLen();
            }
        }

        //{------------------------------------------------------------------------------}
        //{  LibererBlocs : libère l'espace memoire du buffer zDataOut de la SSVWxx.dll	   }
        //{ Désallouer pZDataOut															}
        //***************************************************************************************                                                                      
        public static void LibererBlocs(IntPtr pZDataOut)
        {
            // A zero pointer means no native buffer was handed out, so the export is not looked
            // up. Otherwise the pointer goes back to SSV_LibererZoneMem, which requires the
            // library to still be loaded, so this must run before FISISV_SSV_TermLIB.
            if (pZDataOut != IntPtr.Zero)
            {
                IntPtr remotePtr = DeclareCS32.GetProcAddress(Fisisv.hDll_SSV, "SSV_LibererZoneMem");
                //Création du delegate correspondant à la fonction:
                SSV_LibererZoneMem fonc = (SSV_LibererZoneMem)Marshal.GetDelegateForFunctionPointer(remotePtr, typeof(SSV_LibererZoneMem));
                //appel de la fonction:
                fonc(pZDataOut);
            }
        }

        #region ---Delegate---
        /// <summary>
        /// Public, unlike the other delegate types. It has no explicit calling convention, so the
        /// marshaller uses the platform default, which is stdcall on Windows.
        /// </summary>
        public delegate void SSV_LibererZoneMem(IntPtr Zone);

        /// <summary>
        /// The only delegate with an explicit StdCall attribute. The others use the same platform
        /// default.
        /// </summary>
        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        delegate ushort SSV_InitLIB2(string sesamini);

        delegate ushort SSV_TermLIB();

        /// <summary>
        /// The byte[] input is marshalled as a pointer to its first element. The ref IntPtr and ref
        /// uint parameters let the native side return the address and length of an output buffer it
        /// allocated. That buffer later goes to SSV_LibererZoneMem.
        /// </summary>
        delegate ushort SSV_SignerFactureCPS(string NomRessource_CPS, string NomRessource_VIT, string pCodePorteur_CPS, byte noLogSituation, byte[] ZDonneesEntree, uint TailleDonneesEntree, ref IntPtr ZDonneesSortie, ref uint TailleDonneesSortie);

        /// <summary>
        /// Takes the input pointer table as one IntPtr and the sizes as a ulong array of 64-bit
        /// values. It also takes two caller-allocated 30-slot tables, which the native side fills
        /// with output pointers and output sizes.
        /// </summary>
        delegate ushort SSV_TraduireARL(short pNbZDataIn, IntPtr ZDonneesEntree, ulong[] TailleDonneesEntree, IntPtr ZDonneesSortie, IntPtr TailleDonneesSortie);

        delegate ushort SSV_LireConfig(ref IntPtr ZDonneesSortie, ref uint TailleDonneesSortie);

        delegate ushort SSV_ChiffrerFacture(byte[] ZDonneesEntree, uint TailleDonneesEntree, ref IntPtr ZDonneesSortie, ref uint TailleDonneesSortie);
        delegate ushort SSV_SignerFactureVitale(string NomRessource_VIT, byte[] ZDonneesEntree, uint TailleDonneesEntree, ref IntPtr ZDonneesSortie, ref uint TailleDonneesSortie);
        delegate ushort SSV_CalculerHashFactureAssure(string numSerieSV, byte[] ZDonneesEntree, uint TailleDonneesEntree, ref IntPtr ZDonneesSortie, ref uint TailleDonneesSortie);
        delegate ushort SSV_AjouterSignatureAssureFacture(byte[] ZDonneesEntree, uint TailleDonneesEntree, ref IntPtr ZDonneesSortie, ref uint TailleDonneesSortie);
        /// <summary>
        /// The two leading parameters are single characters, built from digits in
        /// FISISV_SSV_FormaterFactures.
        /// </summary>
        delegate ushort SSV_FormaterFactures(char FactureACreer, char ModeSecur, byte typeFlux, byte[] ZDonneesEntree, uint TailleDonneesEntree, ref IntPtr ZDonneesSortie, ref uint TailleDonneesSortie);

        /// <summary>
        /// nbDonneesSortie is in/out: 30 goes in and the output count comes back. ZDonneesSortie
        /// can be replaced by the native side, which is why the caller keeps the address it
        /// allocated.
        /// </summary>
        delegate ushort SSV_SignerLotCPS(string NomRessource_CPS, string NomRessource_VIT, string pCodePorteur_CPS, byte noLogSituation, short pNbZDataIn, byte[] ZDonneesEntree, uint TailleDonneesEntree, ref short nbDonneesSortie, ref IntPtr ZDonneesSortie, ref uint TailleDonneesSortie);
        /// <summary>
        /// The output count comes back by reference, while the output pointers and sizes go into
        /// caller-allocated unmanaged tables.
        /// </summary>
        delegate ushort SSV_FormaterLot(short pNbZDataIn, IntPtr ZDonneesEntree, ulong[] TailleDonneesEntree, ref short pNbZDonneesSortie, IntPtr ZDonneesSortie, IntPtr TailleDonneesSortie);

        delegate ushort SSV_FormaterFichier(byte[] ZDonneesEntree, uint TailleDonneesEntree, ref IntPtr ZDonneesSortie, ref uint TailleDonneesSortie);
        #endregion
    }
}
