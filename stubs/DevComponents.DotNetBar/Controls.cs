// Stand-in for DevComponents DotNetBar (a commercial control library that no registry serves): its buttons, labels, panels and forms as the plain Windows Forms controls they extend.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace DevComponents.DotNetBar
{
    /// <summary>A button; setting Expanded opens its sub items as a menu below it.</summary>
    public class ButtonX : Button
    {
        private readonly ToolTip m_ToolTip = new ToolTip();
        private ContextMenuStrip m_Menu;

        public ButtonX()
        {
            SubItems = BaseItem.CreateRoot(this).SubItems;
        }

        public SubItemsCollection SubItems { get; }
        public eButtonColor ColorTable { get; set; }
        public string CustomColorName { get; set; }
        public RoundRectangleShapeDescriptor Shape { get; set; }
        public eDotNetBarStyle Style { get; set; }

        public string Tooltip
        {
            get { return m_ToolTip.GetToolTip(this); }
            set { m_ToolTip.SetToolTip(this, value); }
        }

        /// <summary>True while the menu of the sub items is open.</summary>
        public bool Expanded
        {
            get { return m_Menu != null; }
            set
            {
                if (value == Expanded) return;
                if (!value) { m_Menu.Close(); return; }
                if (SubItems.Count == 0) return;
                m_Menu = new ContextMenuStrip();
                ItemViews.Fill(m_Menu.Items, SubItems, true);
                m_Menu.Closed += (s, e) => m_Menu = null;
                m_Menu.Show(this, new Point(0, Height));
            }
        }

        /// <summary>
        /// The button draws its caption itself in one line: Mono's plain button draws none in the low (21 pixel)
        /// buttons the designers give it.
        /// </summary>
        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            if (ClientSize.Height < Font.Height + 9)
                TextRenderer.DrawText(e.Graphics, Text, Font, ClientRectangle, Enabled ? ForeColor : SystemColors.GrayText,
                    TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter | TextFormatFlags.SingleLine | TextFormatFlags.EndEllipsis);
        }
    }

    /// <summary>A label.</summary>
    public class LabelX : Label
    {
        public ElementStyle BackgroundStyle { get; } = new ElementStyle();
        public int PaddingBottom { get { return Padding.Bottom; } set { Padding = new Padding(Padding.Left, Padding.Top, Padding.Right, value); } }
        public int PaddingLeft { get { return Padding.Left; } set { Padding = new Padding(value, Padding.Top, Padding.Right, Padding.Bottom); } }
        public bool WordWrap { get; set; }

        public StringAlignment TextAlignment
        {
            get { return (StringAlignment)(Bit(TextAlign) % 4); }
            set { TextAlign = (ContentAlignment)(1 << (4 * (int)TextLineAlignment + (int)value)); }
        }

        public StringAlignment TextLineAlignment
        {
            get { return (StringAlignment)(Bit(TextAlign) / 4); }
            set { TextAlign = (ContentAlignment)(1 << (4 * (int)value + (int)TextAlignment)); }
        }

        /// <summary>ContentAlignment holds one bit: 4 per row, one per column.</summary>
        private static int Bit(ContentAlignment align)
        {
            int bit = 0;
            for (int value = (int)align; value > 1; value >>= 1) bit++;
            return bit;
        }
    }

    /// <summary>A panel.</summary>
    public class PanelEx : Panel
    {
        public ItemStyle Style { get; } = new ItemStyle();
        public Color CanvasColor { get; set; }
        public eDotNetBarStyle ColorSchemeStyle { get; set; }
        public bool MarkupUsesStyleAlignment { get; set; }

        protected override void OnPaintBackground(PaintEventArgs e)
        {
            base.OnPaintBackground(e);
            if (Style.BackgroundImage != null) e.Graphics.DrawImage(Style.BackgroundImage, 0, 0);
        }
    }

    /// <summary>A form.</summary>
    public class Office2007Form : Form
    {
        /// <summary>The caption of the form.</summary>
        public string TitleText
        {
            get { return Text; }
            set { Text = value; }
        }
    }

    /// <summary>A button that picks a colour.</summary>
    public class ColorPickerButton : Button
    {
        private Color m_SelectedColor;

        public event EventHandler SelectedColorChanged;

        // Asks for the texts of the picker's own popup; this picker opens the system colour dialog, which has no texts to ask for.
#pragma warning disable CS0067
        public event EventHandler<LocalizeEventArgs> LocalizeString;
#pragma warning restore CS0067

        public eButtonColor ColorTable { get; set; }
        public Rectangle SelectedColorImageRectangle { get; set; }
        public eDotNetBarStyle Style { get; set; }
        public bool ThemeAware { get; set; }

        public Color SelectedColor
        {
            get { return m_SelectedColor; }
            set
            {
                m_SelectedColor = value;
                BackColor = value.IsEmpty ? SystemColors.Control : value;
                SelectedColorChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        protected override void OnClick(EventArgs e)
        {
            base.OnClick(e);
            using (ColorDialog dialog = new ColorDialog { Color = m_SelectedColor })
                if (dialog.ShowDialog(this) == DialogResult.OK) SelectedColor = dialog.Color;
        }
    }

    /// <summary>A named action with a text.</summary>
    public class Command : System.ComponentModel.Component
    {
        public string Name { get; set; }
        public string Text { get; set; }
    }

    /// <summary>Asks for the text of a string the control shows.</summary>
    public class LocalizeEventArgs : EventArgs
    {
        public string Key { get; set; }
        public string LocalizedValue { get; set; }
        public bool Handled { get; set; }
    }

    /// <summary>The look of an element; kept, not drawn.</summary>
    public class ElementStyle
    {
        public string Name { get; set; }
        public string Class { get; set; }
        public string Description { get; set; }
        public Color BackColor { get; set; }
        public Color BackColor2 { get; set; }
        public int BackColorGradientAngle { get; set; }
        public Color BorderColor { get; set; }
        public eStyleBorderType BorderBottom { get; set; }
        public eStyleBorderType BorderLeft { get; set; }
        public eStyleBorderType BorderRight { get; set; }
        public eStyleBorderType BorderTop { get; set; }
        public int BorderBottomWidth { get; set; }
        public int BorderLeftWidth { get; set; }
        public int BorderRightWidth { get; set; }
        public int BorderTopWidth { get; set; }
        public eCornerType CornerType { get; set; }
        public int CornerDiameter { get; set; }
        public Font Font { get; set; }
        public int PaddingBottom { get; set; }
        public int PaddingLeft { get; set; }
        public int PaddingRight { get; set; }
        public int PaddingTop { get; set; }
        public Color TextColor { get; set; }
        public eStyleTextAlignment TextAlignment { get; set; }
        public int MarginLeft { get; set; }
    }

    /// <summary>The look of a panel; kept, not drawn.</summary>
    public class ItemStyle
    {
        public StringAlignment Alignment { get; set; }
        public ColorEx BackColor1 { get; } = new ColorEx();
        public ColorEx BackColor2 { get; } = new ColorEx();
        public ColorEx BorderColor { get; } = new ColorEx();
        public ColorEx ForeColor { get; } = new ColorEx();
        public eBorderType Border { get; set; }
        public eBorderSide BorderSide { get; set; }
        public Image BackgroundImage { get; set; }
        public int GradientAngle { get; set; }
    }

    /// <summary>A colour taken from a part of the colour scheme.</summary>
    public class ColorEx
    {
        public eColorSchemePart ColorSchemePart { get; set; }
        public Color Color { get; set; }
    }

    /// <summary>The rounded corners of a button.</summary>
    public class RoundRectangleShapeDescriptor
    {
        public RoundRectangleShapeDescriptor(int cornerSize) { CornerSize = cornerSize; }
        public int CornerSize { get; }
    }

    public enum eDotNetBarStyle { Office2003, VS2005, Office2007, Office2010, StyleManagerControlled }
    public enum eButtonColor { BlueWithBackground, OrangeWithBackground }
    public enum eCornerType { Square }
    public enum eStyleBorderType { None, Solid }
    public enum eStyleTextAlignment { Near, Center }
    public enum eOrientation { Horizontal, Vertical }
    public enum eBorderType { None, SingleLine }
    public enum eBorderSide { None, Bottom }
    public enum eColorSchemePart { None, PanelBackground, PanelBackground2, PanelBorder, PanelText }
}
