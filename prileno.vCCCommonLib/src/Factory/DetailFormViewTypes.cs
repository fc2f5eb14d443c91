/*
 * Detail view layouts. TabControl and RemoteDesktop alias 0 and 1, and ShowChilds and Report add 2
 * and 3.
 */
namespace prileno.vCCCommonLib.Factory
{
    public enum DetailFormViewTypes
    {
        TabView = 0,
        DocumentView = 1,

        // names the other parts use
        TabControl = TabView,
        RemoteDesktop = DocumentView,
        ShowChilds = 2,
        Report = 3
    }
}
