using System;
using System.Drawing;
using System.IO;

namespace prileno.vRDCommonLib.Params
{
    /// <summary>
    /// An icon that connections, folders and applications can show (their IconId / ImageId).
    /// </summary>
    [Serializable]
    public class IconParams
    {
        /// <summary>
        /// The image id the items name in IconId / ImageId.
        /// </summary>
        public Guid Id;
        public bool CustomIcon;
        /// <summary>
        /// The icon or image file's bytes.
        /// </summary>
        public byte[] BinaryData;
        /// <summary>
        /// Read the picture from Filename instead of BinaryData.
        /// </summary>
        public bool CreateFromPath;
        public string Filename = string.Empty;

        public IconParams()
        {
        }

        public Image GetImage16()
        {
            return GetImage(16);
        }

        public Image GetImage24()
        {
            return GetImage(24);
        }

        private Image GetImage(int size)
        {
            byte[] data = (CreateFromPath && File.Exists(Filename)) ? File.ReadAllBytes(Filename) : BinaryData;
            if (data == null || data.Length == 0)
                return null;
            try
            {
                using (MemoryStream ms = new MemoryStream(data))
                using (Icon icon = new Icon(ms, size, size))
                    return icon.ToBitmap();
            }
            catch (ArgumentException)
            {
                // not an icon file: scale the picture
                using (MemoryStream ms = new MemoryStream(data))
                using (Image image = Image.FromStream(ms))
                    return new Bitmap(image, size, size);
            }
        }
    }
}
