// Stand-in for DevComponents DotNetBar (a commercial control library that no registry serves): plain Windows Forms doing the work the program relies on.
using System.ComponentModel;

namespace DevComponents.DotNetBar
{
    /// <summary>Keeps the bars and items of one form.</summary>
    public class DotNetBarManager : Component
    {
    }
}
