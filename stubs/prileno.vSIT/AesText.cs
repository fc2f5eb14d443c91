// Stand-in for the maker's password encryption library prileno.vSIT: AES helper shared by vSecureIT and vSecureIT2.
using System;
using System.IO;
using System.Security.Cryptography;
using System.Text;

namespace prileno.vSIT
{
    /// <summary>
    /// AES-256 in CBC mode; a fresh IV stands before each cipher text. Keys come from pass
    /// phrases through PBKDF2.
    /// </summary>
    internal static class AesText
    {
        private static readonly byte[] s_Salt = Encoding.UTF8.GetBytes("prileno.vSIT.Salt");

        public static byte[] DeriveKey(string passPhrase)
        {
            using (Rfc2898DeriveBytes derive = new Rfc2898DeriveBytes(passPhrase, s_Salt, 1000))
            {
                return derive.GetBytes(32);
            }
        }

        public static byte[] Encrypt(byte[] key, string clearText)
        {
            byte[] data = Encoding.UTF8.GetBytes(clearText ?? string.Empty);
            using (Aes aes = Aes.Create())
            {
                aes.Key = key;
                aes.GenerateIV();
                using (MemoryStream stream = new MemoryStream())
                {
                    stream.Write(aes.IV, 0, aes.IV.Length);
                    using (CryptoStream crypto = new CryptoStream(stream, aes.CreateEncryptor(), CryptoStreamMode.Write))
                    {
                        crypto.Write(data, 0, data.Length);
                    }
                    return stream.ToArray();
                }
            }
        }

        /// <summary>Throws a CryptographicException when the key does not fit the cipher text.</summary>
        public static string Decrypt(byte[] key, byte[] cipher)
        {
            using (Aes aes = Aes.Create())
            {
                aes.Key = key;
                byte[] iv = new byte[aes.BlockSize / 8];
                Array.Copy(cipher, iv, iv.Length);
                aes.IV = iv;
                using (ICryptoTransform decryptor = aes.CreateDecryptor())
                {
                    return Encoding.UTF8.GetString(decryptor.TransformFinalBlock(cipher, iv.Length, cipher.Length - iv.Length));
                }
            }
        }
    }
}
