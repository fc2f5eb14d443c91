/*
 * Encrypts an XML document into a file under a key derived from a password the user types, and
 * reads such a file back into a document. Both directions ask for the password through the private
 * modal PasswordDialog, which returns null on cancel. They then build an AES object through
 * CreateAes from the password and a 16-byte salt. Encryption writes a fresh random salt and the IV
 * ahead of the ciphertext, and decryption reads both back from the same offsets, so the two
 * methods must keep the same layout and key derivation.
 */
using System;
using System.IO;
using System.Security.Cryptography;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using prileno.vRDCommonLib.Params;
using prileno.vRDCommonLib.Properties;

namespace prileno.vRDCommonLib.Helper
{
    /// <summary>
    /// Writes and reads XML documents as files protected by a password the user enters
    /// (backups and exports). File: 16 bytes salt, 16 bytes IV, the AES encrypted UTF-8 text.
    /// </summary>
    public static class CryptoHelper
    {
        private const int SaltSize = 16;

        /// <summary>
        /// Asks for a new password (twice) and writes the encrypted document.
        /// </summary>
        public static SPResult EncryptWithPassword(XmlDocument xmlDoc, string fileName)
        {
            // The password is asked for before the file is opened, so cancelling leaves any
            // existing file untouched.
            string password = PasswordDialog.Ask(true);
            if (password == null)
                return SPResult.Fail;
            byte[] salt = new byte[SaltSize];
            new RNGCryptoServiceProvider().GetBytes(salt);
            // CreateAes sets only the key; Aes.Create supplies a random IV, which is written right
            // after the salt.
            using (Aes aes = CreateAes(password, salt))
            using (FileStream file = new FileStream(fileName, FileMode.Create))
            {
                file.Write(salt, 0, salt.Length);
                file.Write(aes.IV, 0, aes.IV.Length);
                // Disposing the CryptoStream writes the final padded block, so it has to close
                // before the file stream, as the nested using blocks ensure.
                using (CryptoStream crypto = new CryptoStream(file, aes.CreateEncryptor(), CryptoStreamMode.Write))
                {
                    byte[] text = Encoding.UTF8.GetBytes(xmlDoc.OuterXml);
                    crypto.Write(text, 0, text.Length);
                }
            }
            return SPResult.Ok;
        }

        /// <summary>
        /// Asks for the password and loads the decrypted document. A wrong password gives
        /// SPResult_ImportPassword, a file that is no such file Fail_FileFormat.
        /// </summary>
        public static SPResult DecryptWithPassword(string fileName, XmlDocument xmlDoc)
        {
            byte[] data = File.ReadAllBytes(fileName);
            // The file needs at least 48 bytes: the salt, the IV and one 16-byte AES block. A
            // 40-byte file returns Fail_FileFormat without asking for a password.
            if (data.Length < 2 * SaltSize + 16)
                return SPResult.Fail_FileFormat;
            string password = PasswordDialog.Ask(false);
            if (password == null)
                return SPResult.Fail;
            byte[] salt = new byte[SaltSize];
            Array.Copy(data, salt, SaltSize);
            try
            {
                using (Aes aes = CreateAes(password, salt))
                {
                    byte[] iv = new byte[16];
                    // The IV sits at offset 16, after the salt, and the ciphertext starts at
                    // offset 32.
                    Array.Copy(data, SaltSize, iv, 0, 16);
                    aes.IV = iv;
                    using (ICryptoTransform decryptor = aes.CreateDecryptor())
                    {
                        byte[] text = decryptor.TransformFinalBlock(data, 2 * SaltSize, data.Length - 2 * SaltSize);
                        xmlDoc.LoadXml(Encoding.UTF8.GetString(text));
                    }
                }
            }
            catch (CryptographicException)
            {
                // A wrong key usually fails the padding check here.
                return SPResult.SPResult_ImportPassword;
            }
            catch (XmlException)
            {
                // If the padding happens to pass with a wrong key, the garbage text fails to parse
                // as XML and is reported the same way.
                return SPResult.SPResult_ImportPassword;
            }
            return SPResult.Ok;
        }

        private static Aes CreateAes(string password, byte[] salt)
        {
            Aes aes = Aes.Create();
            // PBKDF2 with 10000 iterations gives a 32-byte AES-256 key, and the same password and
            // salt always give the same key.
            aes.Key = new Rfc2898DeriveBytes(password, salt, 10000).GetBytes(32);
            return aes;
        }

        /// <summary>
        /// Asks the user for the password of a file.
        /// </summary>
        private class PasswordDialog : Form
        {
            private TextBox m_tbPassword = new TextBox();
            private TextBox m_tbRepPassword = new TextBox();

            private PasswordDialog(bool repeat)
            {
                Text = Resources.PasswordDialog_Title_Text;
                FormBorderStyle = FormBorderStyle.FixedDialog;
                StartPosition = FormStartPosition.CenterParent;
                MinimizeBox = MaximizeBox = false;
                // The confirm row adds 30 pixels, so the buttons placed at the height minus 32 sit
                // at 78 or at 48.
                ClientSize = new System.Drawing.Size(330, repeat ? 110 : 80);
                AddRow(Resources.PasswordDialog_LabelPassword_Text, m_tbPassword, 12);
                if (repeat)
                    AddRow(Resources.PasswordDialog_LabelRepPassword_Text, m_tbRepPassword, 42);
                Button ok = new Button { Text = "OK", Left = 160, Top = ClientSize.Height - 32 };
                Button cancel = new Button { Text = "Cancel", Left = 245, Top = ClientSize.Height - 32, DialogResult = DialogResult.Cancel };
                ok.Click += delegate
                {
                    // On a mismatch DialogResult stays unset, so the dialog stays open for another
                    // try.
                    if (repeat && m_tbPassword.Text != m_tbRepPassword.Text)
                        MessageBox.Show(this, Resources.PasswordDialog_ConfirmPassword_Warning, Text, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    else
                        DialogResult = DialogResult.OK;
                };
                Controls.Add(ok);
                Controls.Add(cancel);
                AcceptButton = ok;
                CancelButton = cancel;
            }

            private void AddRow(string label, TextBox textBox, int top)
            {
                // The label sits 3 pixels lower so that it lines up with the text inside the text
                // box.
                Controls.Add(new Label { Text = label, Left = 10, Top = top + 3, Width = 140 });
                textBox.SetBounds(155, top, 160, 20);
                textBox.UseSystemPasswordChar = true;
                Controls.Add(textBox);
            }

            /// <summary>
            /// The password, or null when the user cancels.
            /// </summary>
            public static string Ask(bool repeat)
            {
                using (PasswordDialog dialog = new PasswordDialog(repeat))
                    return dialog.ShowDialog() == DialogResult.OK ? dialog.m_tbPassword.Text : null;
            }
        }
    }
}
