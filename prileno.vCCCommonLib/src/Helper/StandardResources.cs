/*
 * Looks up standard texts and icons by the name of their enum value. Texts come from the program
 * resources. Icons come from embedded .ico resources of the vCCResources assembly. Each image call
 * opens the icon stream again and renders it at the size asked for. A missing resource gives null,
 * not an exception.
 */
using System.Drawing;
using System.IO;
using System.Reflection;
using prileno.vCCAPI.Resources;
using prileno.vCCCommonLib.Configuration;

namespace prileno.vCCCommonLib.Helper
{
    /// <summary>
    /// The standard texts (buttons, captions) of the program's resources, by type name.
    /// </summary>
    public class StandardResources : IStandardStrings
    {
        public string GetString(StandardStringTypes type)
        {
            return GetResources.Res(type.ToString());
        }
    }

    /// <summary>
    /// The standard icons of the resource assembly vCCResources
    /// (prileno.vCCResources.Icons.&lt;type in lower case&gt;.ico) in the sizes the program shows.
    /// </summary>
    public class StandardImages : IStandardImages
    {
        public Image GetStandardImage16(StandardImageTypes type)
        {
            return GetImage(type, 16);
        }

        public Image GetStandardImage24(StandardImageTypes type)
        {
            return GetImage(type, 24);
        }

        public Image GetStandardImage32(StandardImageTypes type)
        {
            return GetImage(type, 32);
        }

        public Image GetStandardImage48(StandardImageTypes type)
        {
            return GetImage(type, 48);
        }

        public Icon GetStandardIcon(StandardImageTypes type)
        {
            using (Stream stream = OpenIcon(type))
            {
                return stream == null ? null : new Icon(stream);
            }
        }

        private static Image GetImage(StandardImageTypes type, int size)
        {
            using (Stream stream = OpenIcon(type))
            {
                // Icon chooses the image in the file that is nearest to size by size, and ToBitmap
                // copies it. For 24, the entry closest to 24 by 24 is used.
                return stream == null ? null : new Icon(stream, size, size).ToBitmap();
            }
        }

        private static Stream OpenIcon(StandardImageTypes type)
        {
            // The name uses the lower-cased enum name, so the embedded file names must be lower
            // case. GetManifestResourceStream returns null when no resource has that name.
            return Assembly.Load("vCCResources").GetManifestResourceStream("prileno.vCCResources.Icons." + type.ToString().ToLowerInvariant() + ".ico");
        }
    }
}
