/*
 * A settings panel for the display and experience options of a remote desktop connection: color
 * depth in a drop-down and eight feature check boxes, bound to one ConnectionRDPParams object. The
 * Params setter keeps the object and pushes its values into the controls, while the getter copies
 * the controls back into that same object and returns it. Every control's LostFocus runs that
 * getter, so the held object follows the user's edits as focus moves. MultiEdit widens the first
 * table column and hands the control to MultiEditHelper.
 */
using System;
using System.Windows.Forms;
using prileno.vRDCommonLib.Helper;
using prileno.vRDCommonLib.Params;
using prileno.vRDCommonLib.Properties;

namespace prileno.vRDCommonLib.Controls.ConnectionProperties.RDP
{
    public class Experience : UserControl
    {
        #region Public Properties

        /// <summary>
        /// The five combo indexes match the order in which LoadResources adds the color-depth
        /// items, so 0 is 8 bpp and 4 is 32 bpp.
        /// </summary>
        public ConnectionRDPParams Params
        {
            get
            {
                // If nothing is selected (index -1), no case matches and ColorDepth keeps its
                // previous value; index 2, for example, stores 16 bpp.
                switch (cbColors.SelectedIndex)
                {
                    case 0:
                        m_Params.ColorDepth = RDPColorDepth.ColorDepth8bpp;
                        break;
                    case 1:
                        m_Params.ColorDepth = RDPColorDepth.ColorDepth15bpp;
                        break;
                    case 2:
                        m_Params.ColorDepth = RDPColorDepth.ColorDepth16bpp;
                        break;
                    case 3:
                        m_Params.ColorDepth = RDPColorDepth.ColorDepth24bpp;
                        break;
                    case 4:
                        m_Params.ColorDepth = RDPColorDepth.ColorDepth32bpp;
                        break;
                }

                m_Params.Themes = cbThemes.Checked;
                m_Params.BitmapCaching = cbBmpCache.Checked;
                m_Params.SmartSizing = cbSmartSizing.Checked;
                m_Params.DirectX = cbDirectX.Checked;
                m_Params.DesktopBackground = cbDesktopBackground.Checked;
                m_Params.WindowDrag = cbShowContentsWhileDraggin.Checked;
                m_Params.EnableFontSmoothing = cbFontSmoothing.Checked;
                m_Params.EnableDesktopComposition = cbDesktopComposition.Checked;

                // The getter fills the held object rather than a new one, so a caller that kept
                // the reference from the setter sees the current control values.
                return m_Params;
            }
            set
            {
                // The value must not be null, because its members are read right after this line;
                // the reference is kept, not copied, and later getter calls write into it.
                m_Params = value;

                // A depth outside these five cases leaves the combo selection unchanged. These
                // indexes are valid only because LoadResources has already added the five items.
                switch (m_Params.ColorDepth)
                {
                    case RDPColorDepth.ColorDepth8bpp:
                        cbColors.SelectedIndex = 0;
                        break;
                    case RDPColorDepth.ColorDepth15bpp:
                        cbColors.SelectedIndex = 1;
                        break;
                    case RDPColorDepth.ColorDepth16bpp:
                        cbColors.SelectedIndex = 2;
                        break;
                    case RDPColorDepth.ColorDepth24bpp:
                        cbColors.SelectedIndex = 3;
                        break;
                    case RDPColorDepth.ColorDepth32bpp:
                        cbColors.SelectedIndex = 4;
                        break;
                }

                cbThemes.Checked = m_Params.Themes;
                cbBmpCache.Checked = m_Params.BitmapCaching;
                cbSmartSizing.Checked = m_Params.SmartSizing;
                cbDirectX.Checked = m_Params.DirectX;
                cbDesktopBackground.Checked = m_Params.DesktopBackground;
                cbShowContentsWhileDraggin.Checked = m_Params.WindowDrag;
                cbFontSmoothing.Checked = m_Params.EnableFontSmoothing;
                cbDesktopComposition.Checked = m_Params.EnableDesktopComposition;
            }
        }

        public bool MultiEdit
        {
            get { return m_MultiEdit; }
            set
            {
                // The first column holds the hidden multi-edit check boxes; it is 25 wide while
                // multi-edit is on and 15 when off.
                m_MultiEdit = value;

                if (m_MultiEdit)
                {
                    tableLayoutPanel1.ColumnStyles[0].Width = 25;
                    // The helper is called only when multi-edit is switched on; switching it off
                    // changes the column width alone.
                    MultiEditHelper.SetMultiEditCheckBoxes(this, m_MultiEdit);
                }
                else
                    tableLayoutPanel1.ColumnStyles[0].Width = 15;
            }
        } 

        #endregion

        #region Private Fields

        /// <summary>
        /// Created in the constructor so the getter works before any caller assigns Params.
        /// </summary>
        private ConnectionRDPParams m_Params;
        private bool m_MultiEdit;
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Label lblColorDepth;
        private System.Windows.Forms.CheckBox cbThemes;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private System.Windows.Forms.CheckBox cbBmpCache;
        private System.Windows.Forms.ComboBox cbColors;
        private System.Windows.Forms.CheckBox cbSmartSizing;
        private System.Windows.Forms.CheckBox cbDirectX;
        private System.Windows.Forms.CheckBox cbDesktopBackground;
        private System.Windows.Forms.CheckBox cbShowContentsWhileDraggin;
        private System.Windows.Forms.CheckBox cbFontSmoothing;
        private System.Windows.Forms.CheckBox cbDesktopComposition;
        private DevComponents.DotNetBar.LabelX lblAppearance;
        private DevComponents.DotNetBar.LabelX lblAllow;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX4;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX2;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX3;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX1;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX5;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX6;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX7;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX8;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX9; 

        #endregion

        #region Constructor

        /// <summary>
        /// InitializeComponent must come first, since the later steps use the controls it creates;
        /// LoadResources must fill the combo before the Params setter can select an index.
        /// </summary>
        public Experience()
        {
            InitializeComponent();
            LoadResources();
            m_Params = new ConnectionRDPParams();
            RegisterFocusLostHandlers(Controls);
        } 

        #endregion

        #region Private Methods

        // Рекурсивный поиск контролов
        private void RegisterFocusLostHandlers(Control.ControlCollection controls)
        {
            // Depth-first: each control's children are handled before the control itself, and
            // every level, including the table panel, gets the handler.
            foreach (Control contl in controls)
            {
                RegisterFocusLostHandlers(contl.Controls); //Обработчик события LostFocus не наследуется. Поиск контролов-детей. Обработчик ставится на каждый элемент управления.
                contl.LostFocus += ValueChanged;
            }
        }

        /// <summary>
        /// Reading Params is done only for its side effect of copying the controls into the held
        /// object; the returned value is discarded.
        /// </summary>
        private void ValueChanged(object sender, EventArgs e)
        {
            var params1 = Params;
        }

        private void LoadResources()
        {
            lblAppearance.Text = Resources.ConnectionProperties_LabelAppearance_Text;
            lblAllow.Text = Resources.ConnectionProperties_LabelAllowTheFollowing_Text;

            lblColorDepth.Text = Resources.ConnectionProperties_LabelColorDepth_Text;
            
            // Clearing first keeps the list at exactly five entries, in the order the Params
            // switches rely on.
            cbColors.Items.Clear();
            cbColors.Items.Add(Resources.ConnectionRDPProperties_ColorDepth_256_Text);
            cbColors.Items.Add(Resources.ConnectionRDPProperties_ColorDepth_15Bit_Text);
            cbColors.Items.Add(Resources.ConnectionRDPProperties_ColorDepth_16Bit_Text);
            cbColors.Items.Add(Resources.ConnectionRDPProperties_ColorDepth_24Bit_Text);
            cbColors.Items.Add(Resources.ConnectionRDPProperties_ColorDepth_32Bit_Text);

            // The DirectX check box gets no resource text and keeps the label set by the designer.
            cbThemes.Text = Resources.ConnectionRDPProperties_CheckBoxThemes_Text;
            cbBmpCache.Text = Resources.ConnectionRDPProperties_CheckBoxBitmapCaching_Text;
            cbSmartSizing.Text = Resources.ConnectionRDPProperties_CheckBoxSmartSizing_Text;
            cbDesktopBackground.Text = Resources.ConnectionRDPProperties_CheckBoxBackground_Text;
            cbShowContentsWhileDraggin.Text = Resources.ConnectionRDPProperties_CheckBoxWindowDrag_Text;
            cbFontSmoothing.Text = Resources.ConnectionRDPProperties_CheckBoxFontSmoothing_Text;
            cbDesktopComposition.Text = Resources.ConnectionRDPProperties_CheckBoxDesktopComposition_Text;
        } 

        #endregion

        #region Component Designer generated code

        protected override void Dispose(bool disposing)
        {
            // Components are disposed only on an explicit Dispose, not during finalization.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// The table has four columns. Column 0 holds the hidden check boxes tagged "MultiEdit:"
        /// with the setting name, each in the same row as the setting it pairs with. Column 1 holds
        /// the labels and spanning check boxes, and column 2 holds the color combo in row 1.
        /// </summary>
        private void InitializeComponent()
        {
            this.lblColorDepth = new System.Windows.Forms.Label();
            this.cbThemes = new System.Windows.Forms.CheckBox();
            this.cbBmpCache = new System.Windows.Forms.CheckBox();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.checkBoxX4 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.cbColors = new System.Windows.Forms.ComboBox();
            this.cbDirectX = new System.Windows.Forms.CheckBox();
            this.cbDesktopBackground = new System.Windows.Forms.CheckBox();
            this.cbShowContentsWhileDraggin = new System.Windows.Forms.CheckBox();
            this.cbFontSmoothing = new System.Windows.Forms.CheckBox();
            this.cbDesktopComposition = new System.Windows.Forms.CheckBox();
            this.lblAppearance = new DevComponents.DotNetBar.LabelX();
            this.lblAllow = new DevComponents.DotNetBar.LabelX();
            this.cbSmartSizing = new System.Windows.Forms.CheckBox();
            this.checkBoxX2 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX3 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX1 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX5 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX6 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX7 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX8 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX9 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // lblColorDepth
            // 
            this.lblColorDepth.AutoSize = true;
            this.lblColorDepth.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblColorDepth.Location = new System.Drawing.Point(28, 35);
            this.lblColorDepth.Name = "lblColorDepth";
            this.lblColorDepth.Size = new System.Drawing.Size(167, 27);
            this.lblColorDepth.TabIndex = 1;
            this.lblColorDepth.Text = "Color depth:";
            this.lblColorDepth.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // cbThemes
            // 
            this.cbThemes.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.cbThemes, 2);
            this.cbThemes.Dock = System.Windows.Forms.DockStyle.Fill;
            this.cbThemes.Location = new System.Drawing.Point(28, 127);
            this.cbThemes.Name = "cbThemes";
            this.cbThemes.Size = new System.Drawing.Size(544, 21);
            this.cbThemes.TabIndex = 5;
            this.cbThemes.Text = "Visual Styles";
            // 
            // cbBmpCache
            // 
            this.cbBmpCache.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.cbBmpCache, 2);
            this.cbBmpCache.Dock = System.Windows.Forms.DockStyle.Fill;
            this.cbBmpCache.Location = new System.Drawing.Point(28, 154);
            this.cbBmpCache.Name = "cbBmpCache";
            this.cbBmpCache.Size = new System.Drawing.Size(544, 21);
            this.cbBmpCache.TabIndex = 6;
            this.cbBmpCache.Text = "Bitmap Caching";
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.AutoScroll = true;
            this.tableLayoutPanel1.AutoSize = true;
            this.tableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.tableLayoutPanel1.ColumnCount = 4;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 25F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 173F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX4, 0, 10);
            this.tableLayoutPanel1.Controls.Add(this.lblColorDepth, 1, 1);
            this.tableLayoutPanel1.Controls.Add(this.cbThemes, 1, 4);
            this.tableLayoutPanel1.Controls.Add(this.cbBmpCache, 1, 5);
            this.tableLayoutPanel1.Controls.Add(this.cbColors, 2, 1);
            this.tableLayoutPanel1.Controls.Add(this.cbDirectX, 1, 6);
            this.tableLayoutPanel1.Controls.Add(this.cbDesktopBackground, 1, 7);
            this.tableLayoutPanel1.Controls.Add(this.cbShowContentsWhileDraggin, 1, 8);
            this.tableLayoutPanel1.Controls.Add(this.cbFontSmoothing, 1, 9);
            this.tableLayoutPanel1.Controls.Add(this.cbDesktopComposition, 1, 10);
            this.tableLayoutPanel1.Controls.Add(this.lblAppearance, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.lblAllow, 0, 3);
            this.tableLayoutPanel1.Controls.Add(this.cbSmartSizing, 1, 2);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX2, 0, 9);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX3, 0, 8);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX1, 0, 7);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX5, 0, 6);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX6, 0, 5);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX7, 0, 4);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX8, 0, 2);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX9, 0, 1);
            this.tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel1.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanel1.Margin = new System.Windows.Forms.Padding(4);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 12;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel1.Size = new System.Drawing.Size(575, 387);
            this.tableLayoutPanel1.TabIndex = 0;
            // 
            // checkBoxX4
            // 
            this.checkBoxX4.BackColor = System.Drawing.Color.FromArgb(255, 192, 128);
            this.checkBoxX4.BackgroundStyle.Class = "";
            this.checkBoxX4.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX4.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX4.Location = new System.Drawing.Point(3, 289);
            this.checkBoxX4.Name = "checkBoxX4";
            this.checkBoxX4.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX4.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.checkBoxX4.TabIndex = 15;
            this.checkBoxX4.Tag = "MultiEdit:RDPEnableDesktopComposition";
            this.checkBoxX4.TextVisible = false;
            this.checkBoxX4.Visible = false;
            // 
            // cbColors
            // 
            this.cbColors.Dock = System.Windows.Forms.DockStyle.Fill;
            this.cbColors.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbColors.FormattingEnabled = true;
            this.cbColors.Location = new System.Drawing.Point(201, 38);
            this.cbColors.Name = "cbColors";
            this.cbColors.Size = new System.Drawing.Size(371, 21);
            this.cbColors.TabIndex = 2;
            // 
            // cbDirectX
            // 
            this.cbDirectX.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.cbDirectX, 2);
            this.cbDirectX.Dock = System.Windows.Forms.DockStyle.Fill;
            this.cbDirectX.Location = new System.Drawing.Point(28, 181);
            this.cbDirectX.Name = "cbDirectX";
            this.cbDirectX.Size = new System.Drawing.Size(544, 21);
            this.cbDirectX.TabIndex = 7;
            this.cbDirectX.Text = "DirectX";
            this.cbDirectX.UseVisualStyleBackColor = true;
            // 
            // cbDesktopBackground
            // 
            this.cbDesktopBackground.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.cbDesktopBackground, 2);
            this.cbDesktopBackground.Dock = System.Windows.Forms.DockStyle.Fill;
            this.cbDesktopBackground.Location = new System.Drawing.Point(28, 208);
            this.cbDesktopBackground.Name = "cbDesktopBackground";
            this.cbDesktopBackground.Size = new System.Drawing.Size(544, 21);
            this.cbDesktopBackground.TabIndex = 8;
            this.cbDesktopBackground.Text = "Desktop background";
            this.cbDesktopBackground.UseVisualStyleBackColor = true;
            // 
            // cbShowContentsWhileDraggin
            // 
            this.cbShowContentsWhileDraggin.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.cbShowContentsWhileDraggin, 2);
            this.cbShowContentsWhileDraggin.Dock = System.Windows.Forms.DockStyle.Fill;
            this.cbShowContentsWhileDraggin.Location = new System.Drawing.Point(28, 235);
            this.cbShowContentsWhileDraggin.Name = "cbShowContentsWhileDraggin";
            this.cbShowContentsWhileDraggin.Size = new System.Drawing.Size(544, 21);
            this.cbShowContentsWhileDraggin.TabIndex = 9;
            this.cbShowContentsWhileDraggin.Text = "Show contents of window while dragging";
            this.cbShowContentsWhileDraggin.UseVisualStyleBackColor = true;
            // 
            // cbFontSmoothing
            // 
            this.cbFontSmoothing.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.cbFontSmoothing, 2);
            this.cbFontSmoothing.Dock = System.Windows.Forms.DockStyle.Fill;
            this.cbFontSmoothing.Location = new System.Drawing.Point(28, 262);
            this.cbFontSmoothing.Name = "cbFontSmoothing";
            this.cbFontSmoothing.Size = new System.Drawing.Size(544, 21);
            this.cbFontSmoothing.TabIndex = 10;
            this.cbFontSmoothing.Text = "Font smoothing";
            this.cbFontSmoothing.UseVisualStyleBackColor = true;
            // 
            // cbDesktopComposition
            // 
            this.cbDesktopComposition.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.cbDesktopComposition, 2);
            this.cbDesktopComposition.Dock = System.Windows.Forms.DockStyle.Fill;
            this.cbDesktopComposition.Location = new System.Drawing.Point(28, 289);
            this.cbDesktopComposition.Name = "cbDesktopComposition";
            this.cbDesktopComposition.Size = new System.Drawing.Size(544, 21);
            this.cbDesktopComposition.TabIndex = 11;
            this.cbDesktopComposition.Text = "Desktop composition";
            this.cbDesktopComposition.UseVisualStyleBackColor = true;
            // 
            // lblAppearance
            // 
            this.lblAppearance.BackgroundStyle.Class = "";
            this.lblAppearance.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.tableLayoutPanel1.SetColumnSpan(this.lblAppearance, 3);
            this.lblAppearance.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblAppearance.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblAppearance.Location = new System.Drawing.Point(3, 3);
            this.lblAppearance.Name = "lblAppearance";
            this.lblAppearance.Size = new System.Drawing.Size(569, 29);
            this.lblAppearance.TabIndex = 0;
            this.lblAppearance.Text = "Appearance";
            // 
            // lblAllow
            // 
            this.lblAllow.BackgroundStyle.Class = "";
            this.lblAllow.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.tableLayoutPanel1.SetColumnSpan(this.lblAllow, 3);
            this.lblAllow.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblAllow.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblAllow.Location = new System.Drawing.Point(3, 92);
            this.lblAllow.Name = "lblAllow";
            this.lblAllow.Size = new System.Drawing.Size(569, 29);
            this.lblAllow.TabIndex = 4;
            this.lblAllow.Text = "Allow the following";
            // 
            // cbSmartSizing
            // 
            this.cbSmartSizing.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.cbSmartSizing, 2);
            this.cbSmartSizing.Dock = System.Windows.Forms.DockStyle.Fill;
            this.cbSmartSizing.Location = new System.Drawing.Point(28, 65);
            this.cbSmartSizing.Name = "cbSmartSizing";
            this.cbSmartSizing.Size = new System.Drawing.Size(544, 21);
            this.cbSmartSizing.TabIndex = 3;
            this.cbSmartSizing.Text = "Smart Sizing";
            this.cbSmartSizing.UseVisualStyleBackColor = true;
            // 
            // checkBoxX2
            // 
            this.checkBoxX2.BackColor = System.Drawing.Color.FromArgb(255, 192, 128);
            this.checkBoxX2.BackgroundStyle.Class = "";
            this.checkBoxX2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX2.Location = new System.Drawing.Point(3, 262);
            this.checkBoxX2.Name = "checkBoxX2";
            this.checkBoxX2.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX2.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.checkBoxX2.TabIndex = 13;
            this.checkBoxX2.Tag = "MultiEdit:RDPEnableFontSmoothing";
            this.checkBoxX2.TextVisible = false;
            this.checkBoxX2.Visible = false;
            // 
            // checkBoxX3
            // 
            this.checkBoxX3.BackColor = System.Drawing.Color.FromArgb(255, 192, 128);
            this.checkBoxX3.BackgroundStyle.Class = "";
            this.checkBoxX3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX3.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX3.Location = new System.Drawing.Point(3, 235);
            this.checkBoxX3.Name = "checkBoxX3";
            this.checkBoxX3.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX3.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.checkBoxX3.TabIndex = 14;
            this.checkBoxX3.Tag = "MultiEdit:RDPWindowDrag";
            this.checkBoxX3.TextVisible = false;
            this.checkBoxX3.Visible = false;
            // 
            // checkBoxX1
            // 
            this.checkBoxX1.BackColor = System.Drawing.Color.FromArgb(255, 192, 128);
            this.checkBoxX1.BackgroundStyle.Class = "";
            this.checkBoxX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX1.Location = new System.Drawing.Point(3, 208);
            this.checkBoxX1.Name = "checkBoxX1";
            this.checkBoxX1.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.checkBoxX1.TabIndex = 12;
            this.checkBoxX1.Tag = "MultiEdit:RDPDesktopBackground";
            this.checkBoxX1.TextVisible = false;
            this.checkBoxX1.Visible = false;
            // 
            // checkBoxX5
            // 
            this.checkBoxX5.BackColor = System.Drawing.Color.FromArgb(255, 192, 128);
            this.checkBoxX5.BackgroundStyle.Class = "";
            this.checkBoxX5.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX5.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX5.Location = new System.Drawing.Point(3, 181);
            this.checkBoxX5.Name = "checkBoxX5";
            this.checkBoxX5.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX5.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.checkBoxX5.TabIndex = 16;
            this.checkBoxX5.Tag = "MultiEdit:RDPDirectX";
            this.checkBoxX5.TextVisible = false;
            this.checkBoxX5.Visible = false;
            // 
            // checkBoxX6
            // 
            this.checkBoxX6.BackColor = System.Drawing.Color.FromArgb(255, 192, 128);
            this.checkBoxX6.BackgroundStyle.Class = "";
            this.checkBoxX6.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX6.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX6.Location = new System.Drawing.Point(3, 154);
            this.checkBoxX6.Name = "checkBoxX6";
            this.checkBoxX6.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX6.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.checkBoxX6.TabIndex = 17;
            this.checkBoxX6.Tag = "MultiEdit:RDPBitmapCaching";
            this.checkBoxX6.TextVisible = false;
            this.checkBoxX6.Visible = false;
            // 
            // checkBoxX7
            // 
            this.checkBoxX7.BackColor = System.Drawing.Color.FromArgb(255, 192, 128);
            this.checkBoxX7.BackgroundStyle.Class = "";
            this.checkBoxX7.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX7.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX7.Location = new System.Drawing.Point(3, 127);
            this.checkBoxX7.Name = "checkBoxX7";
            this.checkBoxX7.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX7.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.checkBoxX7.TabIndex = 18;
            this.checkBoxX7.Tag = "MultiEdit:RDPThemes";
            this.checkBoxX7.TextVisible = false;
            this.checkBoxX7.Visible = false;
            // 
            // checkBoxX8
            // 
            this.checkBoxX8.BackColor = System.Drawing.Color.FromArgb(255, 192, 128);
            this.checkBoxX8.BackgroundStyle.Class = "";
            this.checkBoxX8.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX8.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX8.Location = new System.Drawing.Point(3, 65);
            this.checkBoxX8.Name = "checkBoxX8";
            this.checkBoxX8.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX8.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.checkBoxX8.TabIndex = 19;
            this.checkBoxX8.Tag = "MultiEdit:RDPSmartSizing";
            this.checkBoxX8.TextVisible = false;
            this.checkBoxX8.Visible = false;
            // 
            // checkBoxX9
            // 
            this.checkBoxX9.BackColor = System.Drawing.Color.FromArgb(255, 192, 128);
            this.checkBoxX9.BackgroundStyle.Class = "";
            this.checkBoxX9.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX9.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX9.Location = new System.Drawing.Point(3, 38);
            this.checkBoxX9.Name = "checkBoxX9";
            this.checkBoxX9.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX9.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.checkBoxX9.TabIndex = 20;
            this.checkBoxX9.Tag = "MultiEdit:RDPColorDepth";
            this.checkBoxX9.TextVisible = false;
            this.checkBoxX9.Visible = false;
            // 
            // Experience
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.AutoScroll = true;
            this.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Margin = new System.Windows.Forms.Padding(4);
            this.Name = "Experience";
            this.Size = new System.Drawing.Size(575, 387);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion
    }
}
