// Stand-in for the maker's shared library prileno.WinCommonLibC (how accounts are shown in the account dialogs); written from the callers in this program.
namespace prileno.WinCommonLibC.Controls
{
    public enum SecurityObjectDisplayType
    {
        Default,
        None,
        DisplayName,
        DomainAndName,
        DomainNT4,
        UserMail,
        Both
    }
}
