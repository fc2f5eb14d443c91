// MenuHandler names the toolbar position type in the singular, ConnectionTab in the plural.
global using ToolbarPosition = prileno.vRDCommonLib.Params.ToolbarPositions;

namespace prileno.vRDCommonLib.Params
{
    /// <summary>
    /// When the vRD icon shows in the notification area; the order is that of the items of the
    /// application settings combo box.
    /// </summary>
    public enum ShowSysTrayIconTypes
    {
        never = 0,
        onMinimize = 1,
        always = 2
    }

    /// <summary>
    /// Where the toolbar of a connection window stands (profile key vRD_ConnToolbar).
    /// </summary>
    public enum ToolbarPositions
    {
        none = 0,
        top = 1,
        bottom = 2
    }

    /// <summary>
    /// Size of the connection pictures in the overview.
    /// </summary>
    public enum ThumbnailSize
    {
        Small = 0,
        Medium = 1,
        Large = 2
    }
}
