/*
 * Selects which object kinds a browse covers; later members alias values 0 to 2.
 */
namespace prileno.vCCCommonLib.Dialogs
{
    public enum ADBrowseType
    {
        UserOnly = 0,
        GroupOnly = 1,
        UserAndGroups = 2,
        Computers = 3,

        // names the other parts use
        User = UserOnly,
        Users = UserOnly,
        RD = UserOnly,
        Group = GroupOnly,
        SearchMultipleObjects = UserAndGroups
    }
}
