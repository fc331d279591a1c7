// Stand-in for ScottGarland.BigInteger: an unsigned integer of any size, made from its bytes
// (most significant first) and written in a given base. Only what 003's document feed calls, to
// write a certificate's serial number in decimal.
using System;
using System.Text;

namespace ScottGarland
{
    public class BigInteger
    {
        private readonly byte[] octets;

        /// <summary>The integer whose bytes are given, most significant first.</summary>
        public BigInteger(byte[] bytes)
        {
            octets = (byte[])bytes.Clone();
        }

        /// <summary>The integer in base radix (2 to 36), without leading zeros.</summary>
        public string ToString(int radix)
        {
            if (radix < 2 || radix > 36)
                throw new ArgumentOutOfRangeException("radix");
            byte[] reste = (byte[])octets.Clone();
            StringBuilder chiffres = new StringBuilder();
            bool nul;
            do
            {
                // One long division of the bytes by radix: the remainder is the next digit.
                int retenue = 0;
                nul = true;
                for (int i = 0; i < reste.Length; i++)
                {
                    int courant = (retenue << 8) | reste[i];
                    reste[i] = (byte)(courant / radix);
                    retenue = courant % radix;
                    if (reste[i] != 0)
                        nul = false;
                }
                chiffres.Insert(0, "0123456789abcdefghijklmnopqrstuvwxyz"[retenue]);
            } while (!nul);
            return chiffres.ToString();
        }
    }
}
