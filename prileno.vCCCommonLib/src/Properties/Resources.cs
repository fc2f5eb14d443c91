/*
 * Exposes three embedded PNG splash header images as static properties, each reading its image
 * from the executing assembly's manifest resources anew on every access rather than caching it.
 */
using System.Drawing;
using System.Reflection;

namespace prileno.vCCCommonLib.Properties
{
    /// <summary>
    /// Images of this assembly (the splash headers), embedded as Properties/&lt;name&gt;.png.
    /// </summary>
    internal static class Resources
    {
        internal static Image header_eval_remotedesktop
        {
            get { return GetImage("header_eval_remotedesktop"); }
        }

        internal static Image header_freeware_remotedesktop
        {
            get { return GetImage("header_freeware_remotedesktop"); }
        }

        internal static Image Splash_Header_CloudFactory
        {
            get { return GetImage("Splash_Header_CloudFactory"); }
        }

        private static Image GetImage(string name)
        {
            // The name is built into a full manifest resource name, so
            // "Splash_Header_CloudFactory" is looked up as
            // prileno.vCCCommonLib.Properties.Splash_Header_CloudFactory.png.
            return Image.FromStream(Assembly.GetExecutingAssembly().GetManifestResourceStream("prileno.vCCCommonLib.Properties." + name + ".png"));
        }
    }
}
