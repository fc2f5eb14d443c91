/*
 * Shows each open connection window as a clickable thumbnail button in a scrolling flow panel.
 * RefreshThumbnails keeps a copy of the documents, renders each window into a full-size bitmap and
 * scales it down to the current thumbnail size. ChangeThumbnailSize picks a new size and
 * re-renders the remembered documents. The context menu asks the menu handler to refresh the
 * thumbnails.
 */
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using prileno.vRDCommonLib;
using prileno.vRDCommonLib.Interfaces;
using prileno.vRDCommonLib.Params;

namespace prileno.vRDControls.DockControls
{
    /// <summary>
    /// Pictures of all open connection windows; a click brings the window to the front.
    /// </summary>
    public class OverviewControl : UserControl, IOverviewDocument, IFloatExtension
    {
        private readonly FlowLayoutPanel m_Panel = new FlowLayoutPanel { Dock = DockStyle.Fill, AutoScroll = true };
        private Size m_ThumbnailSize = new Size(160, 120);
        private List<IConnectionDocument> m_Documents = new List<IConnectionDocument>();

        public OverviewControl()
        {
            ContextMenuStrip = new ContextMenuStrip();
            ContextMenuStrip.Items.Add(Properties.Resources.OverviewDocument_ContextMenu_RefreshThumbnails, null, delegate { TabPages.MenuHandler.OnRefreshThumbnails(false); });
            Controls.Add(m_Panel);
        }

        public Icon FloatWindowIcon { get; set; }

        public void RefreshThumbnails(List<IConnectionDocument> documents)
        {
            // A copy is stored so that ChangeThumbnailSize can rebuild the same set later without
            // relying on the caller's list.
            m_Documents = new List<IConnectionDocument>(documents);
            m_Panel.Controls.Clear();
            foreach (IConnectionDocument doc in m_Documents)
            {
                Control window = (Control)doc;
                Bitmap picture = new Bitmap(m_ThumbnailSize.Width, m_ThumbnailSize.Height);
                // A window with zero width or height is not drawn, and its button shows a blank
                // bitmap of the thumbnail size.
                if (window.Width > 0 && window.Height > 0)
                {
                    using (Bitmap full = new Bitmap(window.Width, window.Height))
                    using (Graphics g = Graphics.FromImage(picture))
                    {
                        window.DrawToBitmap(full, new Rectangle(Point.Empty, window.Size));
                        g.DrawImage(full, new Rectangle(Point.Empty, m_ThumbnailSize));
                    }
                }
                // The click handler captures this local, so each button selects its own document.
                IConnectionDocument selected = doc;
                // The button is 8 pixels wider and 24 taller than the picture. This leaves room
                // for the connection name, which is aligned to the bottom under the top-aligned
                // image.
                Button thumbnail = new Button { Size = new Size(m_ThumbnailSize.Width + 8, m_ThumbnailSize.Height + 24), Image = picture, ImageAlign = ContentAlignment.TopCenter, TextAlign = ContentAlignment.BottomCenter, Text = doc.ConnectionParams.GeneralParams.ConnectionName };
                thumbnail.Click += delegate { selected.SelectDocument(); };
                m_Panel.Controls.Add(thumbnail);
            }
        }

        public void ChangeThumbnailSize(ThumbnailSize thumbnailSize)
        {
            // Small is 120 wide, Medium is 160, and any other value is 240. The height is three
            // quarters of the width, so 240 gives 180 and 120 gives 90.
            int width = thumbnailSize == ThumbnailSize.Small ? 120 : thumbnailSize == ThumbnailSize.Medium ? 160 : 240;
            m_ThumbnailSize = new Size(width, width * 3 / 4);
            RefreshThumbnails(m_Documents);
        }
    }
}
