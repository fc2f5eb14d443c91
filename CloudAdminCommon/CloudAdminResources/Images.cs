/*
 * Loads images and icons embedded in the assembly. Every property access reads the resource again
 * and returns a new object, so callers own what they receive. ProtocolImages and Images share the
 * lookup in Get, and Icons reads an .ico resource the same way.
 */
using System.Drawing;
using System.Reflection;

namespace CloudAdminResources
{
    /// <summary>
    /// Images shared by the dialogs and plug-ins, embedded as CloudAdminResources/Images/&lt;name&gt;.png (and .ico).
    /// </summary>
    public static class Images
    {
        public static Image img_logon => Get("img_logon");
        public static Image businesspeople16 => Get("businesspeople16");
        public static Image businesspeople2_16 => Get("businesspeople2_16");
        public static Image user_monitor16 => Get("user_monitor16");
        public static Image Add => Get("Add");

        internal static Image Get(string name)
        {
            // The name is built as "CloudAdminResources.Images." + name + ".png", so "RDP" reads
            // "CloudAdminResources.Images.RDP.png". The stream is left open because an Image made
            // by FromStream needs its stream for as long as the image lives. A missing resource
            // makes this call throw.
            return Image.FromStream(Assembly.GetExecutingAssembly().GetManifestResourceStream("CloudAdminResources.Images." + name + ".png"));
        }
    }

    /// <summary>
    /// Images of the connection protocols.
    /// </summary>
    public static class ProtocolImages
    {
        public static Image RDP => Images.Get("RDP");
        public static Image ICA => Images.Get("ICA");
        public static Image VNC => Images.Get("VNC");
        public static Image SSH => Images.Get("SSH");
        public static Image Telnet => Images.Get("Telnet");
        public static Image HTTP => Images.Get("HTTP");
        public static Image ExtApp => Images.Get("ExtApp");
    }

    /// <summary>
    /// Window icons.
    /// </summary>
    public static class Icons
    {
        public static Icon users2 => new Icon(Assembly.GetExecutingAssembly().GetManifestResourceStream("CloudAdminResources.Images.users2.ico"));
    }
}
