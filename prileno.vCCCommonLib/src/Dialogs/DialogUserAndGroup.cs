using prileno.WinCommonLibC.Controls;

namespace prileno.vCCCommonLib.Dialogs
{
    /// <summary>
    /// The directory browse dialog under the name the single-account pickers use.
    /// </summary>
    public class DialogUserAndGroup : DialogUsersAndGroups
    {
        public DialogUserAndGroup(ADBrowseType browseType, bool multiSelect, SecurityObjectDisplayType displayType)
            : base(browseType, multiSelect, displayType)
        {
        }
    }
}
