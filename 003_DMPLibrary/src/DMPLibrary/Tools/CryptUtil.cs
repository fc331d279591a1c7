/*
 * Encrypts and decrypts byte arrays with AES-CBC under a key and IV derived from a passphrase.
 * Encryption draws a random 8-byte salt and derives 32 key bytes and 16 IV bytes from passphrase
 * and salt by chained MD5. It encrypts with zero padding and returns the ASCII marker "Salted__",
 * then the salt, then the ciphertext. Decryption reads the salt back from bytes 8 to 15, repeats
 * the same derivation and decrypts the rest, so both sides must share the passphrase, its UTF-8
 * encoding and the algorithm settings.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Security.Cryptography;
using System.IO;

namespace DMPLibrary.Tools {

    public class CryptUtil {


        public static byte[] EncryptDataFromPassword_Aes(ref byte[] data, string passphrase) {

            byte[] salt = new byte[8];
            using (RNGCryptoServiceProvider rng = new RNGCryptoServiceProvider()) {
                // Eight nonzero random bytes; the salt sits at offset 8 of the output, where
                // DecryptDataFromPassword_Aes reads it back.
                rng.GetNonZeroBytes(salt);
            }

            DeriveKeyAndIV_MD5(passphrase, salt, out byte[] key, out byte[] iv);

            byte[] encryptedBytes = EncryptBytesAes(data, key, iv);
            // Layout is 8 marker bytes, 8 salt bytes, then ciphertext; 20 input bytes zero-padded
            // to 32 ciphertext bytes give 48 in total.
            byte[] encryptedBytesWithSalt = new byte[salt.Length + encryptedBytes.Length + 8];

            System.Buffer.BlockCopy(Encoding.ASCII.GetBytes("Salted__"), 0, encryptedBytesWithSalt, 0, 8);
            System.Buffer.BlockCopy(salt, 0, encryptedBytesWithSalt, 8, salt.Length);
            System.Buffer.BlockCopy(encryptedBytes, 0, encryptedBytesWithSalt, salt.Length + 8, encryptedBytes.Length);

            return encryptedBytesWithSalt;
        }

        private static void DeriveKeyAndIV_MD5(string passphrase, byte[] salt,
                                              out byte[] key, out byte[] iv) {
            // Assure 48 octets !
            List<byte> hashList = new List<byte>(48);


            byte[] pass = Encoding.UTF8.GetBytes(passphrase);
            var currentHash = new byte[0];


            using (var md5 = MD5.Create()) {

                bool enoughBytesForKeyAndIv = false;
                // Each round hashes the previous digest followed by passphrase and salt, the first
                // round starting from an empty digest; three 16-byte MD5 digests reach the 48
                // bytes needed.
                while (!enoughBytesForKeyAndIv) {
                    int preHashLength = currentHash.Length + pass.Length + salt.Length;
                    byte[] preHash = new byte[preHashLength];

                    System.Buffer.BlockCopy(currentHash, 0, preHash, 0, currentHash.Length);
                    System.Buffer.BlockCopy(pass, 0, preHash, currentHash.Length, pass.Length);
                    System.Buffer.BlockCopy(salt, 0, preHash, currentHash.Length + pass.Length,
                                            salt.Length);

                    currentHash = md5.ComputeHash(preHash);

                    hashList.AddRange(currentHash);

                    if (hashList.Count >= 48)
                        enoughBytesForKeyAndIv = true;
                }
            }

            key = new byte[32];
            iv = new byte[16];
            // Bytes 0 to 31 become the key, bytes 32 to 47 the IV.
            hashList.CopyTo(0, key, 0, 32);
            hashList.CopyTo(32, iv, 0, 16);
        }

        private static byte[] EncryptBytesAes(byte[] data, byte[] key, byte[] iv) {

            byte[] encryptedBytes;

            using (var alg = CreateAlgorithmAES()) {
                using (var encryptor = alg.CreateEncryptor(key, iv)) {
                    encryptedBytes = EncryptBytes(data, encryptor);
                }
            }

            return encryptedBytes;
        }

        private static SymmetricAlgorithm CreateAlgorithmAES() {
            // Zero padding adds nothing when the data already fills whole blocks, and decryption
            // strips nothing, so decrypted results keep any trailing zero bytes; the cipher is
            // keyed by the explicit key handed to CreateEncryptor or CreateDecryptor.
            SymmetricAlgorithm algorithm = new RijndaelManaged() {
                    Mode = CipherMode.CBC,
                    KeySize = 128,
                    BlockSize = 128,
                    Padding = PaddingMode.Zeros
                    };
            return algorithm;
        }

        private static byte[] EncryptBytes(byte[] data, ICryptoTransform encryptor) {

            // Empty input also throws ArgumentNullException, so encrypting zero bytes fails
            // instead of returning an empty array.
            if (data == null || data.Length == 0)
                throw new System.ArgumentNullException("data");

            if (encryptor == null)
                throw new System.ArgumentNullException("encryptor");


            MemoryStream msEncrypt = null;


            msEncrypt = new MemoryStream();
            using (var csEncrypt = new CryptoStream(msEncrypt, encryptor,
                                               CryptoStreamMode.Write)) {
                csEncrypt.Write(data, 0, data.Length);
                // Pushes the last padded block into msEncrypt before disposal;
                // MemoryStream.ToArray still works after the CryptoStream closes it.
                csEncrypt.FlushFinalBlock();
            }


            return msEncrypt.ToArray();

        }

        public static byte[] DecryptDataFromPassword_Aes(ref byte[] encryptedBytesWithSalt, string passphrase) {

            byte[] salt = new byte[8];
            // The 8 marker bytes are skipped without being compared; input shorter than 16 bytes
            // makes this length negative and the allocation throws, and exactly 16 leaves nothing
            // to decrypt, which throws below.
            byte[] encryptedBytes = new byte[encryptedBytesWithSalt.Length - salt.Length - 8];
            System.Buffer.BlockCopy(encryptedBytesWithSalt, 8, salt, 0, salt.Length);
            System.Buffer.BlockCopy(encryptedBytesWithSalt, salt.Length + 8, encryptedBytes, 0, encryptedBytes.Length);

            DeriveKeyAndIV_MD5(passphrase, salt, out byte[] key, out byte[] iv);

            using (var alg = CreateAlgorithmAES()) {
                using (var decryptor = alg.CreateDecryptor(key, iv)) {
                    return DecryptBytesFromBytesAes(encryptedBytes, decryptor, alg.BlockSize / 8);
                }
            }

        }

        private static byte[] DecryptBytesFromBytesAes(byte[] data, ICryptoTransform decryptor, int blockSize) {

            if (data == null || data.Length == 0)
                throw new System.ArgumentNullException("data");

            if (decryptor == null)
                throw new System.ArgumentNullException("decryptor");


            byte[] decryptedData = null;

            try {
                using (var msDecrypt = new MemoryStream()) {
                    using (var csDecrypt = new CryptoStream(msDecrypt, decryptor, CryptoStreamMode.Write)) {

                        // Zero-fills the ciphertext to a whole number of blocks: 35 bytes with
                        // 16-byte blocks gives (16 - 3) % 16 = 13 extra, 48 total; 32 bytes gives
                        // 0.
                        int toPad = (blockSize - (data.Length % blockSize)) % blockSize;
                        byte[] toDecryptData = new byte[data.Length + toPad];
                        data.CopyTo(toDecryptData, 0);

                        csDecrypt.Write(toDecryptData, 0, toDecryptData.Length);
                        csDecrypt.FlushFinalBlock();
                    }
                    decryptedData = msDecrypt.ToArray();
                }
            }
            catch (Exception ex) {
                // Any failure in the stream work is printed and swallowed, so the method returns
                // null instead of throwing.
                Console.WriteLine(ex.Message);
            }

            return decryptedData;
        }


    }
}
