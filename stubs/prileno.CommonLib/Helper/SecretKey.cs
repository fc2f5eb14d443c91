// Stand-in for the maker's shared library prileno.CommonLib (encryption of stored secrets); written from the callers in this program.
using System;
using System.IO;
using System.Security.Cryptography;
using System.Text;

namespace prileno.CommonLib.Helper
{
    /// <summary>
    /// Encrypts short secrets for storage (AES-256, key derived from this library's own pass
    /// phrase, a fresh IV before each cipher text, Base64 text). An empty cipher text decrypts to
    /// an empty text.
    /// </summary>
    public static class SecretKey
    {
        private static readonly byte[] s_Key = new Rfc2898DeriveBytes("prileno.CommonLib.SecretKey", Encoding.UTF8.GetBytes("CommonLib.Salt"), 1000).GetBytes(32);

        public static string EncryptData(string clearText)
        {
            using (Aes aes = Aes.Create())
            {
                aes.Key = s_Key;
                aes.GenerateIV();
                byte[] data = Encoding.UTF8.GetBytes(clearText ?? string.Empty);
                using (MemoryStream stream = new MemoryStream())
                {
                    stream.Write(aes.IV, 0, aes.IV.Length);
                    using (CryptoStream crypto = new CryptoStream(stream, aes.CreateEncryptor(), CryptoStreamMode.Write))
                    {
                        crypto.Write(data, 0, data.Length);
                    }
                    return Convert.ToBase64String(stream.ToArray());
                }
            }
        }

        public static string DecryptData(string cipherText)
        {
            if (string.IsNullOrEmpty(cipherText))
            {
                return string.Empty;
            }
            byte[] data = Convert.FromBase64String(cipherText);
            using (Aes aes = Aes.Create())
            {
                aes.Key = s_Key;
                byte[] iv = new byte[aes.BlockSize / 8];
                Array.Copy(data, iv, iv.Length);
                aes.IV = iv;
                using (ICryptoTransform decryptor = aes.CreateDecryptor())
                {
                    return Encoding.UTF8.GetString(decryptor.TransformFinalBlock(data, iv.Length, data.Length - iv.Length));
                }
            }
        }
    }
}
