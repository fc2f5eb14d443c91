// Stand-in for DevComponents DotNetBar (a commercial control library that no registry serves): plain Windows Forms doing the work the program relies on.
using System.Collections.Generic;
using System.ComponentModel;
using System.Text;
using System.Windows.Forms;

namespace DevComponents.DotNetBar
{
    /// <summary>Keeps the bars and items of one form.</summary>
    public class DotNetBarManager : Component
    {
        /// <summary>The bars this manager keeps.</summary>
        public List<Bar> Bars { get; } = new List<Bar>();

        /// <summary>The layout of the bars: one line "name=visible" per bar.</summary>
        public string LayoutDefinition
        {
            get
            {
                StringBuilder layout = new StringBuilder();
                foreach (Bar bar in Bars)
                    layout.Append(bar.Name).Append('=').Append(bar.Visible).Append('\n');
                return layout.ToString();
            }
            set
            {
                foreach (string line in (value ?? "").Split('\n'))
                {
                    string[] parts = line.Split('=');
                    if (parts.Length != 2) continue;
                    foreach (Bar bar in Bars)
                        if (bar.Name == parts[0]) bar.Visible = bool.Parse(parts[1]);
                }
            }
        }
    }
}
