using prileno.WinCommonLibC.Controls;

namespace prileno.vCCCommonLib.Dialogs
{
    /// <summary>
    /// The directory browse dialog picking a container (organizational unit) by the LDAP filter its caller sets.
    /// </summary>
    public class DialogSelectActiveDirectoryOU : DialogUsersAndGroups
    {
        public DialogSelectActiveDirectoryOU()
            : base(ADBrowseType.UserAndGroups, false, SecurityObjectDisplayType.Default)
        {
        }

        /// <summary>
        /// Distinguished name of the container picked, or an empty string.
        /// </summary>
        public string SelectedDirectoryPath
        {
            get { return ListViewSelectedItem == null ? string.Empty : ListViewSelectedItem.DistinguishedName; }
        }
    }
}
