using System.Windows.Forms;
using DevComponents.AdvTree;
using prileno.vCCAPI.Resources;
using prileno.vCCCommonLib.Helper;

namespace prileno.vRDCommonLib.Helper
{
    public static class UIHelper
    {
        /// <summary>
        /// Gives the navigation node of the security page its picture.
        /// </summary>
        public static void CustomizeSecurityNode(Node nodeSecurity)
        {
            nodeSecurity.Image = ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.Lock);
        }

        /// <summary>
        /// Makes the input controls of a page read only (or editable again); labels and
        /// containers stay as they are.
        /// </summary>
        public static void SetControlsOfPageReadOnly(Control page, bool readOnly)
        {
            foreach (Control c in page.Controls)
            {
                if (c is TextBoxBase)
                    ((TextBoxBase)c).ReadOnly = readOnly;
                else if (c is ButtonBase || c is ListControl || c is DevComponents.AdvTree.AdvTree)
                    c.Enabled = !readOnly;
                else
                    SetControlsOfPageReadOnly(c, readOnly);
            }
        }
    }
}
