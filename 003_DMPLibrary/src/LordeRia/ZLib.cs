using System;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;

namespace LordeRia
{
    /// <summary>
    /// zlib wrappers that build a gzip buffer from zlib compress output and decompress a gzip file
    /// in place.
    /// </summary>
    public class ZLib
    {
        private const string zlibDLL = "zlib.dll";
      [DllImport("zlib.dll", EntryPoint = "compress")]
        public static extern int compress(IntPtr dest, [In, Out] ref int destLen, byte[] source, int sourceLen);
        [DllImport("zlib.dll", EntryPoint = "crc32")]
        public static extern int crc32(int crc, byte[] buf, int len);
        [DllImport("zlib.dll", EntryPoint = "gzopen")]
        public static extern IntPtr gzopen(string path, string mode);
        [DllImport("zlib.dll", EntryPoint = "gzread")]
        public static extern int gzread(IntPtr file, IntPtr buffer, int length);
        [DllImport("zlib.dll", EntryPoint = "gzclose")]
        public static extern int gzclose(IntPtr file);
        /// <summary>
        /// Precondition: outBuf must not move during the call, because raw addresses into it are
        /// taken. On entry, outLen is the space available to compress from the write position.
        /// outBuf needs 10 header bytes, the name and its zero, and the compressed data plus 4
        /// bytes.
        /// </summary>
        public static long FISISV_ZLIB_Compresser_buffer_GZIP_Name(ref byte[] outBuf, ref int outLen, ref byte[] inBuf, int inLen, string fileName)
        {
            /// Description : Permet de compresser le buffer inBuf dans le buffer outBuf
            /// Parametres  : 
            ///                Entree : inBuf  => buffer   à compresser au format GZIP
            ///                         inLen  => longueur du buffer à compresser
            ///                         fileName => nom du fichier à mettre dans le header de la compression
            ///
            ///                Sortie : outBuf => buffer compressé au format GZIP
            ///                         outLen => longueur du buffer compressé
            ///                         
            /// Retour       :0 : operation reussie
            ///               -1: operation echouée
            ///

            int resultat;
            // compress writes a 2-byte zlib header, deflate data and a 4-byte Adler-32. Writing at
            // offset 8 (or 9 + name length) puts the zlib header where the gzip header or name is
            // written afterwards. The deflate data then starts exactly at byte 10 (or 11 + name
            // length).
            IntPtr Ptr = Marshal.UnsafeAddrOfPinnedArrayElement(outBuf, 8); //on avance de 8 positions (2(magic) + 1(methode) + 1(flags) + 4 (timestamp))
            if ((fileName.Length > 0))
            {
                Ptr = Ptr + fileName.Length + 1; // [Name] + \0
            }
            resultat = compress(Ptr, ref outLen, inBuf, inLen);
            //compresser le buffer pour le générer en gzip
            outBuf[0] = 0X1F;
            outBuf[1] = 0X8B;
            outBuf[2] = 0X8;
            if (fileName.Length == 0)
            {
                outBuf[3] = 0X0;
            }
            else
            {
                outBuf[3] = 0X8;
            }
            outBuf[4] = 0X0;
            outBuf[5] = 0X0;
            outBuf[6] = 0X0;
            outBuf[7] = 0X0;
            outBuf[8] = 0X0;
            outBuf[9] = 0XB;
            //on place le filename
            if (fileName.Length > 0)
            {
                IntPtr nomfic = Marshal.UnsafeAddrOfPinnedArrayElement(outBuf, 10);
                // The name is ASCII-encoded, and fileName.Length counts characters. The byte count
                // matches only for names made of single-byte characters.
                Marshal.Copy(Encoding.ASCII.GetBytes(fileName), 0, nomfic, fileName.Length);
                Marshal.WriteByte(nomfic + fileName.Length, 0X0);
            }

            //on avance au bonne endroit dans le buffer de out (queue)
            IntPtr pfin = Ptr + outLen - 4;
            //on calcul le check somme
            int Crc32 = crc32(0, inBuf, inLen);
            //on l'ecrit dans le buffer
            Marshal.WriteInt32(pfin, Crc32);
            //on ecrit la taille non compresser
            Marshal.WriteInt32(pfin + 4, inLen);
            //on rectifie la taille du buffer compresser
            outLen = outLen + 10 - 2 + 8 - 4; // header + (+8) on ajoute les 6 octets qu'on va mettre a la fin du buffer
                                              //avec le Checksum et la taille non compresée + (-4) les 4 octets qui sont deja mis a la fin du buffer
            if (fileName.Length > 0)
                outLen = outLen + fileName.Length + 1; //on raouet la longueur du fichiers + de l'octet de fins (+ 1)

            //Retour
            return resultat;
        }

        /// <summary>
        /// Returns the zlib compress code, where 0 is success.
        /// </summary>
        public static long FISISV_ZLIB_Decompresser_GZIP(string pFile)
        {
            /// Description : Permet de decompresser le fichier pFile
            /// Parametres  : 
            ///                Entree : pFile  => nom du fichier à decompresser (de type GZIP)
            ///                         outLen => longueur du buffer du fichier decompressé
            ///                         
            ///                Sortie : outBuf => buffer du fichier decompressé
            ///                         outLen => longueur du buffer du fichier decompressé
            ///                         
            /// Retour       :0 : operation reussie
            ///               -1: operation echouée
            ///

            long FISISV_ZLIB_Decompresser_GZIP = 0;
            // A fixed temporary file name is used and cleared first, so concurrent calls share the
            // same file.
            string OutFile = System.IO.Path.GetTempPath() + "B2UNZ";
            System.IO.File.Delete(OutFile);

            IntPtr _ptrfic;
            FileStream ftmp_DefZip;
            int Length;
            IntPtr Out = IntPtr.Zero;
            //on définit les buffer qui vont recevoir les données du fichiers qui a decompresser
          

            //on ouvre le fichier
            _ptrfic = gzopen(pFile, "rb");
            ftmp_DefZip = new FileStream(OutFile, FileMode.Create, FileAccess.Write);
            //on alloue un buffer de 5M
            Length = 5242880 * Marshal.SizeOf(typeof(byte));
            Out = Marshal.AllocHGlobal(Length);
            int BufLen = Length;
            Length = gzread(_ptrfic, Out, BufLen);
            while (Length != 0)
            {
                byte[] outByteArray = new byte[Length - 1 + 1];
                Marshal.Copy(Out, outByteArray, 0, Length);
                ftmp_DefZip.Write(outByteArray, 0, Length);
                Length = gzread(_ptrfic, Out, BufLen);
            }
            ftmp_DefZip.Close();
            gzclose(_ptrfic);
            //on libère le buffer
            Marshal.FreeHGlobal(Out);
            //on supprime l'ancien fichier
            System.IO.File.Delete(pFile);
            // The original file is deleted and replaced by the decompressed output under the same
            // path.
            System.IO.File.Move(OutFile, pFile);

            
            // The shown code always returns 0.
            return FISISV_ZLIB_Decompresser_GZIP;
        }





    }
}
