// Stand-in for the maker's shared library prileno.WinCommonLibC (tree view with check states shown by the node images); written from the callers in this program.
using System.Drawing;
using System.Windows.Forms;

namespace prileno.WinCommonLibC.Controls
{
    public enum TriCheckState
    {
        Unchecked,
        Checked,
        CheckedAndLocked
    }

    /// <summary>
    /// A tree view whose image list holds three images for each given image: checked (index
    /// 3n), unchecked (3n + 1) and checked and locked (3n + 2). A node's image index is its
    /// state; clicking a node switches it between checked and unchecked, locked nodes stay.
    /// </summary>
    public class TriStateTreeView : TreeView
    {
        public TriStateTreeView(ImageList images)
        {
            ImageList = new ImageList { ImageSize = images.ImageSize, ColorDepth = images.ColorDepth };
            foreach (Image image in images.Images)
            {
                ImageList.Images.Add(Mark(image, Color.Green));
                ImageList.Images.Add(Faded(image));
                ImageList.Images.Add(Mark(image, Color.DarkRed));
            }
        }

        public static TriCheckState GetChecked(TreeNode node)
        {
            switch (node.ImageIndex % 3)
            {
                case 0:
                    return TriCheckState.Checked;
                case 2:
                    return TriCheckState.CheckedAndLocked;
                default:
                    return TriCheckState.Unchecked;
            }
        }

        public void SetChecked(TreeNode node, TriCheckState state)
        {
            int offset = state == TriCheckState.Checked ? 0 : state == TriCheckState.Unchecked ? 1 : 2;
            int index = node.ImageIndex < 0 ? offset : node.ImageIndex / 3 * 3 + offset;
            node.ImageIndex = index;
            node.SelectedImageIndex = index;
        }

        protected override void OnNodeMouseClick(TreeNodeMouseClickEventArgs e)
        {
            base.OnNodeMouseClick(e);
            TriCheckState state = GetChecked(e.Node);
            if (e.Button == MouseButtons.Left && state != TriCheckState.CheckedAndLocked)
            {
                SetChecked(e.Node, state == TriCheckState.Checked ? TriCheckState.Unchecked : TriCheckState.Checked);
            }
        }

        /// <summary>The image with a small square in the given colour at its lower right.</summary>
        private static Image Mark(Image image, Color color)
        {
            Bitmap bitmap = new Bitmap(image);
            using (Graphics graphics = Graphics.FromImage(bitmap))
            using (Brush brush = new SolidBrush(color))
            {
                int size = System.Math.Max(4, bitmap.Width / 3);
                graphics.FillRectangle(brush, bitmap.Width - size, bitmap.Height - size, size, size);
            }
            return bitmap;
        }

        private static Image Faded(Image image)
        {
            Bitmap bitmap = new Bitmap(image.Width, image.Height);
            using (Graphics graphics = Graphics.FromImage(bitmap))
            {
                ControlPaint.DrawImageDisabled(graphics, image, 0, 0, Color.Transparent);
            }
            return bitmap;
        }
    }
}
