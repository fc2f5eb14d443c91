// Stand-in for the maker's password encryption library prileno.vSIT2 (second generation, key chosen at logon); real AES that round-trips.
using System;
using System.Security.Principal;
using prileno.vSIT;

namespace prileno.vSIT2
{
    /// <summary>
    /// Encrypts passwords with the key of the current protection mode: the Windows account
    /// (Initialize), a standard key (InitializeWithStandardPwd), a password
    /// (InitializeWithPwd) or a user name with its password (InitializeWithUserPwd). Until one
    /// of them is called the standard key is used. A cipher text decrypts only under the key it
    /// was made with; any other key throws or gives another text. Encrypt and Decrypt (the
    /// stores' shared passwords) use this library's own key, whoever is logged on.
    /// </summary>
    public static class vSecureIT2
    {
        private static byte[] s_Key = AesText.DeriveKey("prileno.vSIT2.Standard");
        private static readonly byte[] s_SharedKey = AesText.DeriveKey("prileno.vSIT2.Shared");

        #region Key selection

        /// <summary>Key of the Windows account that runs the program (its SID, else its name).</summary>
        public static void Initialize()
        {
            string account;
            try
            {
                SecurityIdentifier sid = WindowsIdentity.GetCurrent().User;
                account = sid != null ? sid.Value : Environment.UserDomainName + "\\" + Environment.UserName;
            }
            catch (Exception)
            {
                account = Environment.UserDomainName + "\\" + Environment.UserName;
            }
            s_Key = AesText.DeriveKey("sid:" + account);
        }

        public static void InitializeWithStandardPwd()
        {
            s_Key = AesText.DeriveKey("prileno.vSIT2.Standard");
        }

        public static void InitializeWithPwd(string password)
        {
            s_Key = AesText.DeriveKey("pwd:" + password);
        }

        public static void InitializeWithUserPwd(string userName, string password)
        {
            s_Key = AesText.DeriveKey("user:" + userName + ":" + password);
        }

        #endregion

        #region Encryption

        /// <summary>Encrypts a clear text password into the bytes kept in memory and in files.</summary>
        public static byte[] SetClearTextPassword(string clearText)
        {
            return AesText.Encrypt(s_Key, clearText);
        }

        /// <summary>Decrypts bytes made by SetClearTextPassword; null or no bytes give an empty text.</summary>
        public static string GetClearTextPassword(byte[] cipher)
        {
            return cipher == null || cipher.Length == 0 ? string.Empty : AesText.Decrypt(s_Key, cipher);
        }

        /// <summary>Encrypts a clear text password into Base64 text for the database.</summary>
        public static string Encrypt(string clearText)
        {
            return Convert.ToBase64String(AesText.Encrypt(s_SharedKey, clearText));
        }

        public static string Decrypt(string cipherText)
        {
            return string.IsNullOrEmpty(cipherText) ? string.Empty : AesText.Decrypt(s_SharedKey, Convert.FromBase64String(cipherText));
        }

        #endregion
    }
}
