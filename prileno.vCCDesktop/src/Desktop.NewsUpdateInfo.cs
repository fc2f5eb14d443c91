/*
 * Adds to the Desktop form a static flag that starts true and a nested class holding the result of
 * a news check: whether an update exists, plus the new and old news ids.
 */
using System.Drawing.Imaging;
using System.Resources;
using System.Windows.Forms;
using prileno.CommonLib;
using prileno.vCCAPI.Common;

namespace prileno.vCCDesktop
{
    internal partial class Desktop : System.Windows.Forms.Form, IDesktop
    {
        /// <summary>
        /// Static, so one value is shared by every Desktop instance.
        /// </summary>
        private static bool m_SaveCurrentConnection = true;
        public class NewsUpdateInfo
        {
            /// <summary>
            /// Only the old id is set here, so UpdateAvailable stays false and NewNewsId stays 0.
            /// </summary>
            public NewsUpdateInfo(int oldNewsId)
            {
                this.OldNewsId = oldNewsId;
            }
            public NewsUpdateInfo(bool updateAvailable, int newNewsId, int oldNewsId)
            {
                this.UpdateAvailable = updateAvailable;
                this.NewNewsId = newNewsId;
                this.OldNewsId = oldNewsId;
            }
            public bool UpdateAvailable { get; set; }
            public int NewNewsId { get; set; }
            public int OldNewsId { get; set; }
        }
    }
}
