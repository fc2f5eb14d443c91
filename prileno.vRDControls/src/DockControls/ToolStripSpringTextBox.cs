using System;
using System.Drawing;
using System.Windows.Forms;

namespace prileno.vRDControls.DockControls
{
    /// <summary>
    /// Toolbar text box that takes whatever width a horizontal ToolStrip has left. Several such
    /// boxes split that width equally, and none goes below its default width.
    /// </summary>
    public class ToolStripSpringTextBox : ToolStripTextBox
    {
        /// <summary>
        /// Each visible spring box runs this same calculation over the same items, so all of them
        /// arrive at the same width.
        /// </summary>
        public override Size GetPreferredSize(Size constrainingSize)
        {
            // Use the default size if the text box is on the overflow menu
            // or is on a vertical ToolStrip.
            if (IsOnOverflow || Owner.Orientation == Orientation.Vertical)
            {
                return this.DefaultSize;
            }

            // Declare a variable to store the total available width as 
            //  it is calculated, starting with the display width of the 
            //  owning ToolStrip.
            Int32 width = Owner.DisplayRectangle.Width;

            // Subtract the width of the overflow button if it is displayed. 
            if (Owner.OverflowButton.Visible)
            {
                width = width - Owner.OverflowButton.Width -
                    Owner.OverflowButton.Margin.Horizontal;
            }

            // Declare a variable to maintain a count of ToolStripSpringTextBox 
            // items currently displayed in the owning ToolStrip. 
            Int32 springBoxCount = 0;

            foreach (ToolStripItem item in Owner.Items)
            {
                // Ignore items on the overflow menu and hidden items.
                if (item.IsOnOverflow || !item.Visible)
                {
                    continue;
                }

                if (item is ToolStripSpringTextBox)
                {
                    // For ToolStripSpringTextBox items, increment the count and 
                    // subtract the margin width from the total available width.
                    springBoxCount++;
                    width -= item.Margin.Horizontal;
                }
                else
                {
                    // For all other items, subtract the full width from the total
                    // available width.
                    width = width - item.Width - item.Margin.Horizontal;
                }
            }

            // If there are multiple ToolStripSpringTextBox items in the owning
            // ToolStrip, divide the total available width between them. A 
            // nonzero value is returned for every item, even if the available space
            // has been used up.
            if (springBoxCount > 1)
            {
                // Integer division drops the remainder. For example, a 600 px display, one 100 px
                // button with 2 px margin and two spring boxes with 2 px margins each give 600 -
                // 102 - 2 - 2 = 494, which becomes 247 per box.
                width /= springBoxCount;
            }

            // If the available space is less than the default width, use the
            // default width, forcing one or more items onto the overflow menu.
            if (width < this.DefaultSize.Width)
            {
                width = this.DefaultSize.Width;
            }

            // Retrieve the preferred size from the base class, but change the
            // width to the calculated width.
            Size size = base.GetPreferredSize(constrainingSize);
            // Only the width is replaced, so the height still follows the base text box.
            size.Width = width;
            return size;
        }
    }
}
