/*
 * Loads the plug-in's PNG images from the assembly's manifest resources, building a new Image on
 * every property read.
 */
using System.Drawing;
using System.Reflection;

namespace PlugInVMware.Properties
{
    /// <summary>
    /// Images of the plug-in, embedded as Properties/&lt;name&gt;.png.
    /// </summary>
    public partial class Resources
    {
        public static Image VMware16 => GetImage("VMware16");

        public static Image keyboard_key16 => GetImage("keyboard_key16");

        /// <summary>
        /// For "VMware16" it reads the resource "PlugInVMware.Properties.VMware16.png".
        /// </summary>
        private static Image GetImage(string name)
        {
            return Image.FromStream(Assembly.GetExecutingAssembly().GetManifestResourceStream("PlugInVMware.Properties." + name + ".png"));
        }
    }
}
