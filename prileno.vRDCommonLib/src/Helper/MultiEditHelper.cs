using System.Collections.Generic;
using System.Windows.Forms;

namespace prileno.vRDCommonLib.Helper
{
    /// <summary>
    /// The property pages mark the check box of each setting that multi-edit can change with
    /// the Tag "MultiEdit:&lt;setting&gt;[;&lt;setting&gt;...]" (the keys StoreManager.SetMultiEditConnectionParams
    /// reads).
    /// </summary>
    public static class MultiEditHelper
    {
        private const string TagPrefix = "MultiEdit:";

        /// <summary>
        /// Shows (multi-edit on) or hides the multi-edit check boxes of the page, unchecked.
        /// </summary>
        public static void SetMultiEditCheckBoxes(Control page, bool multiEdit)
        {
            foreach (CheckBox checkBox in GetMultiEditCheckBoxes(page))
            {
                checkBox.Checked = false;
                checkBox.Visible = multiEdit;
            }
        }

        /// <summary>
        /// Adds the settings whose check box is checked to properties.
        /// </summary>
        public static void GetMultiEditProperties(Control page, List<string> properties)
        {
            foreach (CheckBox checkBox in GetMultiEditCheckBoxes(page))
            {
                if (checkBox.Checked)
                    properties.AddRange(((string)checkBox.Tag).Substring(TagPrefix.Length).Split(';'));
            }
        }

        private static List<CheckBox> GetMultiEditCheckBoxes(Control parent)
        {
            List<CheckBox> list = new List<CheckBox>();
            foreach (Control c in parent.Controls)
            {
                if (c is CheckBox && c.Tag is string && ((string)c.Tag).StartsWith(TagPrefix))
                    list.Add((CheckBox)c);
                list.AddRange(GetMultiEditCheckBoxes(c));
            }
            return list;
        }
    }
}
