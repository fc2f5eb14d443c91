/*
 * Fills a session combo box from the current user's sessions registry key and selects an entry by
 * value. The first entry is always a none item with an empty value, so SelectPuttySessionItem can
 * fall back to index 0 when no item's Value is an exact, case-sensitive match.
 */
using System.Web;
using Microsoft.Win32;
using DevComponents.DotNetBar.Controls;
using System.Windows.Forms;

namespace PlugInSSHTelnet.Helper
{
    public class PuttyHelper
    {
        public const string PUTTYSESSIONSREGISTRYKEY = "Software\\SimonTatham\\PuTTY\\Sessions";
        public static void FillPuTTYSessionCombo(ComboBoxEx cbSessions)
        {
            cbSessions.Items.Clear();
            cbSessions.Items.Add(new PuttySessionComboItem(Properties.Resources.ComboBox_None_Text, string.Empty));
            RegistryKey sessionsKey = Registry.CurrentUser.OpenSubKey(PUTTYSESSIONSREGISTRYKEY);

            if (sessionsKey != null)
            {
                string[] sessionsNames = sessionsKey.GetSubKeyNames();
                // Names are URL-decoded in place before the items are made, so the combo shows
                // readable names instead of the encoded key names.
                for (int i = 0; i < sessionsNames.Length; i++) sessionsNames[i] = HttpUtility.UrlDecode(sessionsNames[i]);
                foreach (string sessionsName in sessionsNames)
                {
                    cbSessions.Items.Add(new PuttySessionComboItem(sessionsName));
                }
                sessionsKey.Close();
            }
        }

        public static void SelectPuttySessionItem(ComboBoxEx cbSessions, string value)
        {
            bool finded = false;
            // Each item is cast to PuttySessionComboItem, which holds for lists built by
            // FillPuTTYSessionCombo.
            foreach (PuttySessionComboItem item in cbSessions.Items)
            {
                if (item.Value == value)
                {
                    cbSessions.SelectedItem = item;
                    finded = true;
                    break;
                }
            }
            if (!finded) cbSessions.SelectedIndex = 0;
        }
    }
}
