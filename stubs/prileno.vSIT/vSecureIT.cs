// Stand-in for the maker's password encryption library prileno.vSIT (first generation, one fixed key); real AES that round-trips.
using System;

namespace prileno.vSIT
{
    /// <summary>
    /// Encrypts stored passwords with this library's own key; cipher texts are Base64. An empty
    /// cipher text decrypts to an empty password.
    /// </summary>
    public static class vSecureIT
    {
        private static readonly byte[] s_Key = AesText.DeriveKey("prileno.vSIT.vSecureIT");

        public static string Encrypt(string clearText)
        {
            return Convert.ToBase64String(AesText.Encrypt(s_Key, clearText));
        }

        public static string Decrypt(string cipherText)
        {
            return string.IsNullOrEmpty(cipherText) ? string.Empty : AesText.Decrypt(s_Key, Convert.FromBase64String(cipherText));
        }
    }
}
