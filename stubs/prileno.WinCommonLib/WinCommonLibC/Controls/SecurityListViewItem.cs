// Stand-in for the maker's shared library prileno.WinCommonLibC (a user or group in the account lists); written from the callers in this program.
using System.Windows.Forms;

namespace prileno.WinCommonLibC.Controls
{
    /// <summary>
    /// A list view item for a directory account: Name is the account name, the other
    /// properties its domain names, display name, SID and distinguished name.
    /// </summary>
    public class SecurityListViewItem : ListViewItem
    {
        public string Domain { get; set; }

        public string DomainNT4 { get; set; }

        public string DisplayName { get; set; }

        public string Sid { get; set; }

        public string DistinguishedName { get; set; }
    }
}
