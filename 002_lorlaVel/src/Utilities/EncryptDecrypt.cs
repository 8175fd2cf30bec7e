/*
 * Turns a string into Base64 of a random IV followed by AES cipher text, and turns that back into
 * the string. Both directions get their key from CreateAes, so text decrypts only with the same
 * passphrase, salt and iteration count.
 */
using System;
using System.IO;
using System.Security.Cryptography;
using System.Text;

namespace lorlaVel.Utilities
{
    /// <summary>
    /// Keeps a secret such as the access key unreadable in the settings store: AES with a key
    /// derived from a fixed passphrase, the random IV stored in front of the cipher text, Base64.
    /// </summary>
    public class EncryptDecrypt
    {
        private static readonly byte[] Salt = Encoding.UTF8.GetBytes("lorlaVel.Connector.Settings");
        private const string Passphrase = "lorlaVel POS Connector";

        public string EncryptData(string plainText)
        {
            using (var aes = CreateAes())
            using (var output = new MemoryStream())
            {
                // A fresh IV on each call makes equal inputs encrypt differently. It is written
                // first because DecryptData reads it from the front.
                aes.GenerateIV();
                output.Write(aes.IV, 0, aes.IV.Length);
                // Disposing the CryptoStream writes the final padded block, so ToArray must run
                // after this block closes.
                using (var crypto = new CryptoStream(output, aes.CreateEncryptor(), CryptoStreamMode.Write))
                {
                    // Null encrypts the same as an empty string.
                    var bytes = Encoding.UTF8.GetBytes(plainText ?? "");
                    crypto.Write(bytes, 0, bytes.Length);
                }
                return Convert.ToBase64String(output.ToArray());
            }
        }

        public string DecryptData(string cipherText)
        {
            var data = Convert.FromBase64String(cipherText);
            using (var aes = CreateAes())
            {
                // AES blocks are 128 bits, so the first 16 bytes are the IV and the rest is cipher
                // text.
                var iv = new byte[aes.BlockSize / 8];
                Array.Copy(data, iv, iv.Length);
                aes.IV = iv;
                using (var crypto = new CryptoStream(new MemoryStream(data, iv.Length, data.Length - iv.Length), aes.CreateDecryptor(), CryptoStreamMode.Read))
                using (var reader = new StreamReader(crypto, Encoding.UTF8))
                {
                    return reader.ReadToEnd();
                }
            }
        }

        private static Aes CreateAes()
        {
            var aes = Aes.Create();
            // PBKDF2 with 1000 iterations; 32 bytes make a 256-bit key.
            using (var derive = new Rfc2898DeriveBytes(Passphrase, Salt, 1000))
                aes.Key = derive.GetBytes(32);
            return aes;
        }
    }
}
