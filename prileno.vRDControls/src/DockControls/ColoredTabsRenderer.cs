using TD.SandDock.Rendering;

namespace prileno.vRDControls.DockControls
{
    /// <summary>
    /// Draws the tabs of the dock windows of the workspace.
    /// </summary>
    public class ColoredTabsRenderer : RendererBase
    {
    }
}
