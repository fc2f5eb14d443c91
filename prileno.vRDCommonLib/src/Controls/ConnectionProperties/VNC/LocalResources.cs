/*
 * A WinForms user control that edits a connection's VNC local-resource settings: clipboard
 * sharing, three-button mouse emulation, swapping mouse buttons 2 and 3, cursor handling and local
 * cursor shape. The Params property moves values between a ConnectionVNCParams object and the
 * controls, reading each combo box index as an enum value and writing enum values back as indexes.
 * The constructor fills the combo boxes from resources before any Params is assigned, so the order
 * of the added items defines the index mapping. Every child control's LostFocus runs the Params
 * getter, which refreshes the held object from the UI.
 */
using System;
using System.Windows.Forms;
using prileno.vRDCommonLib.Params;
using prileno.vRDCommonLib.Properties;
using prileno.vRDCommonLib.Helper;

namespace prileno.vRDCommonLib.Controls.ConnectionProperties.VNC
{
    public class LocalResources : UserControl
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.lblGeneral = new DevComponents.DotNetBar.LabelX();
            this.lblMouse = new DevComponents.DotNetBar.LabelX();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.checkBoxX5 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.chkClipboard = new System.Windows.Forms.CheckBox();
            this.chk3ButtonMouseEmulation = new System.Windows.Forms.CheckBox();
            this.chkSwapMouseButtons = new System.Windows.Forms.CheckBox();
            this.lblCursor = new System.Windows.Forms.Label();
            this.lblLocalCursor = new System.Windows.Forms.Label();
            this.cbCursor = new System.Windows.Forms.ComboBox();
            this.cbLocalCursor = new System.Windows.Forms.ComboBox();
            this.checkBoxX4 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX1 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX2 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX3 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // lblGeneral
            this.lblGeneral.BackgroundStyle.Class = "";
            this.lblGeneral.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.tableLayoutPanel1.SetColumnSpan(this.lblGeneral, 3);
            this.lblGeneral.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblGeneral.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblGeneral.Location = new System.Drawing.Point(4, 4);
            this.lblGeneral.Margin = new System.Windows.Forms.Padding(4);
            this.lblGeneral.Name = "lblGeneral";
            this.lblGeneral.Size = new System.Drawing.Size(567, 27);
            this.lblGeneral.TabIndex = 0;
            this.lblGeneral.Text = "General";
            // lblMouse
            this.lblMouse.BackgroundStyle.Class = "";
            this.lblMouse.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.tableLayoutPanel1.SetColumnSpan(this.lblMouse, 3);
            this.lblMouse.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblMouse.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblMouse.Location = new System.Drawing.Point(4, 66);
            this.lblMouse.Margin = new System.Windows.Forms.Padding(4);
            this.lblMouse.Name = "lblMouse";
            this.lblMouse.Size = new System.Drawing.Size(567, 27);
            this.lblMouse.TabIndex = 2;
            this.lblMouse.Text = "Mouse";
            // tableLayoutPanel1
            this.tableLayoutPanel1.AutoScroll = true;
            this.tableLayoutPanel1.AutoSize = true;
            this.tableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.tableLayoutPanel1.ColumnCount = 4;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 25F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 208F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX5, 0, 6);
            this.tableLayoutPanel1.Controls.Add(this.lblGeneral, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.lblMouse, 0, 2);
            this.tableLayoutPanel1.Controls.Add(this.chkClipboard, 1, 1);
            this.tableLayoutPanel1.Controls.Add(this.chk3ButtonMouseEmulation, 1, 3);
            this.tableLayoutPanel1.Controls.Add(this.chkSwapMouseButtons, 1, 4);
            this.tableLayoutPanel1.Controls.Add(this.lblCursor, 1, 5);
            this.tableLayoutPanel1.Controls.Add(this.lblLocalCursor, 1, 6);
            this.tableLayoutPanel1.Controls.Add(this.cbCursor, 2, 5);
            this.tableLayoutPanel1.Controls.Add(this.cbLocalCursor, 2, 6);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX4, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX1, 0, 3);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX2, 0, 4);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX3, 0, 5);
            this.tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel1.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanel1.Margin = new System.Windows.Forms.Padding(4);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 8;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel1.Size = new System.Drawing.Size(575, 255);
            this.tableLayoutPanel1.TabIndex = 0;
            // checkBoxX5
            this.checkBoxX5.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
            this.checkBoxX5.BackgroundStyle.Class = "";
            this.checkBoxX5.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX5.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX5.Location = new System.Drawing.Point(3, 181);
            this.checkBoxX5.Name = "checkBoxX5";
            this.checkBoxX5.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX5.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.checkBoxX5.TabIndex = 18;
            this.checkBoxX5.Tag = "MultiEdit:VNCCursorShape";
            this.checkBoxX5.TextVisible = false;
            this.checkBoxX5.Visible = false;
            // chkClipboard
            this.chkClipboard.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.chkClipboard, 2);
            this.chkClipboard.Dock = System.Windows.Forms.DockStyle.Fill;
            this.chkClipboard.Location = new System.Drawing.Point(28, 38);
            this.chkClipboard.Name = "chkClipboard";
            this.chkClipboard.Size = new System.Drawing.Size(544, 21);
            this.chkClipboard.TabIndex = 1;
            this.chkClipboard.Text = "Clipboard";
            this.chkClipboard.UseVisualStyleBackColor = true;
            // chk3ButtonMouseEmulation
            this.chk3ButtonMouseEmulation.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.chk3ButtonMouseEmulation, 2);
            this.chk3ButtonMouseEmulation.Dock = System.Windows.Forms.DockStyle.Fill;
            this.chk3ButtonMouseEmulation.Location = new System.Drawing.Point(28, 100);
            this.chk3ButtonMouseEmulation.Name = "chk3ButtonMouseEmulation";
            this.chk3ButtonMouseEmulation.Size = new System.Drawing.Size(544, 21);
            this.chk3ButtonMouseEmulation.TabIndex = 3;
            this.chk3ButtonMouseEmulation.Text = "3-button mouse emulation";
            this.chk3ButtonMouseEmulation.UseVisualStyleBackColor = true;
            // chkSwapMouseButtons
            this.chkSwapMouseButtons.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.chkSwapMouseButtons, 2);
            this.chkSwapMouseButtons.Dock = System.Windows.Forms.DockStyle.Fill;
            this.chkSwapMouseButtons.Location = new System.Drawing.Point(28, 127);
            this.chkSwapMouseButtons.Name = "chkSwapMouseButtons";
            this.chkSwapMouseButtons.Size = new System.Drawing.Size(544, 21);
            this.chkSwapMouseButtons.TabIndex = 4;
            this.chkSwapMouseButtons.Text = "Swap mouse buttons 2 and 3";
            this.chkSwapMouseButtons.UseVisualStyleBackColor = true;
            // lblCursor
            this.lblCursor.AutoSize = true;
            this.lblCursor.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblCursor.Location = new System.Drawing.Point(28, 151);
            this.lblCursor.Name = "lblCursor";
            this.lblCursor.Size = new System.Drawing.Size(202, 27);
            this.lblCursor.TabIndex = 5;
            this.lblCursor.Text = "Cursor:";
            this.lblCursor.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // lblLocalCursor
            this.lblLocalCursor.AutoSize = true;
            this.lblLocalCursor.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblLocalCursor.Location = new System.Drawing.Point(28, 178);
            this.lblLocalCursor.Name = "lblLocalCursor";
            this.lblLocalCursor.Size = new System.Drawing.Size(202, 27);
            this.lblLocalCursor.TabIndex = 7;
            this.lblLocalCursor.Text = "Local cursor shape:";
            this.lblLocalCursor.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // cbCursor
            this.cbCursor.Dock = System.Windows.Forms.DockStyle.Fill;
            this.cbCursor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbCursor.DropDownWidth = 225;
            this.cbCursor.FormattingEnabled = true;
            this.cbCursor.Location = new System.Drawing.Point(236, 154);
            this.cbCursor.Name = "cbCursor";
            this.cbCursor.Size = new System.Drawing.Size(336, 21);
            this.cbCursor.TabIndex = 6;
            // cbLocalCursor
            this.cbLocalCursor.Dock = System.Windows.Forms.DockStyle.Fill;
            this.cbLocalCursor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbLocalCursor.FormattingEnabled = true;
            this.cbLocalCursor.Location = new System.Drawing.Point(236, 181);
            this.cbLocalCursor.Name = "cbLocalCursor";
            this.cbLocalCursor.Size = new System.Drawing.Size(336, 21);
            this.cbLocalCursor.TabIndex = 8;
            // checkBoxX4
            this.checkBoxX4.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
            this.checkBoxX4.BackgroundStyle.Class = "";
            this.checkBoxX4.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX4.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX4.Location = new System.Drawing.Point(3, 38);
            this.checkBoxX4.Name = "checkBoxX4";
            this.checkBoxX4.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX4.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.checkBoxX4.TabIndex = 14;
            this.checkBoxX4.Tag = "MultiEdit:VNCClipboard";
            this.checkBoxX4.TextVisible = false;
            this.checkBoxX4.Visible = false;
            // checkBoxX1
            this.checkBoxX1.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
            this.checkBoxX1.BackgroundStyle.Class = "";
            this.checkBoxX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX1.Location = new System.Drawing.Point(3, 100);
            this.checkBoxX1.Name = "checkBoxX1";
            this.checkBoxX1.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.checkBoxX1.TabIndex = 15;
            this.checkBoxX1.Tag = "MultiEdit:VNCEmulate3Button";
            this.checkBoxX1.TextVisible = false;
            this.checkBoxX1.Visible = false;
            // checkBoxX2
            this.checkBoxX2.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
            this.checkBoxX2.BackgroundStyle.Class = "";
            this.checkBoxX2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX2.Location = new System.Drawing.Point(3, 127);
            this.checkBoxX2.Name = "checkBoxX2";
            this.checkBoxX2.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX2.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.checkBoxX2.TabIndex = 16;
            this.checkBoxX2.Tag = "MultiEdit:VNCSwapButtons";
            this.checkBoxX2.TextVisible = false;
            this.checkBoxX2.Visible = false;
            // checkBoxX3
            this.checkBoxX3.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
            this.checkBoxX3.BackgroundStyle.Class = "";
            this.checkBoxX3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX3.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX3.Location = new System.Drawing.Point(3, 154);
            this.checkBoxX3.Name = "checkBoxX3";
            this.checkBoxX3.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX3.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.checkBoxX3.TabIndex = 17;
            this.checkBoxX3.Tag = "MultiEdit:VNCCursor";
            this.checkBoxX3.TextVisible = false;
            this.checkBoxX3.Visible = false;
            // LocalResources
            this.AutoScaleMode = AutoScaleMode.Inherit;
            this.AutoScroll = true;
            this.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Margin = new System.Windows.Forms.Padding(4);
            this.Name = "LocalResources";
            this.Size = new System.Drawing.Size(575, 255);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        private DevComponents.DotNetBar.LabelX lblGeneral;
        private TableLayoutPanel tableLayoutPanel1;
        private DevComponents.DotNetBar.LabelX lblMouse;
        private CheckBox chkClipboard;
        private CheckBox chk3ButtonMouseEmulation;
        private CheckBox chkSwapMouseButtons;
        private Label lblLocalCursor;
        private ComboBox cbCursor;
        private Label lblCursor;
        private ComboBox cbLocalCursor;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX5;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX4;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX1;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX2;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX3;
        #endregion

        /// <summary>
        /// Holds the object that Params returns. The setter replaces it with the caller's instance,
        /// so later getter calls write the UI values into that same object.
        /// </summary>
        private ConnectionVNCParams m_Params;
        private bool m_MultiEdit = false;
        /// <summary>
        /// Only the true branch calls MultiEditHelper. Both branches resize column 0, which holds
        /// the hidden checkboxes tagged "MultiEdit:..." next to each setting.
        /// </summary>
        public bool MultiEdit
        {
            get
            {
                return m_MultiEdit;
            }
            set
            {
                m_MultiEdit = value;

                if (m_MultiEdit == false)
                {
                    // 15 pixels leaves a narrow margin when the multi-edit checkboxes are not in
                    // use; the designer default is 25.
                    this.tableLayoutPanel1.ColumnStyles[0].Width = 15.0f;
                }
                else
                {
                    this.tableLayoutPanel1.ColumnStyles[0].Width = 25.0f;

                    MultiEditHelper.SetMultiEditCheckBoxes(this, m_MultiEdit);
                }
            }
        }

        public LocalResources()
        {
            // LoadResources must run after InitializeComponent, because it sets Text and Items on
            // controls that InitializeComponent creates.
            InitializeComponent();
            LoadResources();

            // A default object lets the Params getter work before any caller assigns a value.
            m_Params = new ConnectionVNCParams();

            // Subscribes only after the combo boxes are filled, so a focus change cannot read
            // indexes before the items exist.
            RegisterFocusLostHandlers(this.Controls);
        }

        /// <summary>
        /// Recurses before subscribing, so controls nested inside tableLayoutPanel1 get the handler
        /// as well as the panel itself.
        /// </summary>
        private void RegisterFocusLostHandlers(Control.ControlCollection controls)
        {
            foreach (Control control in controls)
            {
                RegisterFocusLostHandlers(control.Controls);

                control.LostFocus += ValueChanged;
            }
        }

        private void ValueChanged(object sender, EventArgs e)
        {
            // Reading Params copies the current control state into m_Params. The returned value
            // itself is discarded.
            var param = Params;
        }

        private void LoadResources()
        {
            // Tabs and labels                                            
            this.lblGeneral.Text = prileno.vRDCommonLib.Properties.Resources.ConnectionProperties_LabelGeneral_Text;
            this.lblMouse.Text = prileno.vRDCommonLib.Properties.Resources.ConnectionVNCProperties_LabelMouse_Text;
            this.lblCursor.Text = prileno.vRDCommonLib.Properties.Resources.ConnectionVNCProperties_LabelCursor_Text;
            // Clearing first stops repeated calls from duplicating items. The Add order fixes the
            // mapping: index 0, the track-locally text, is cast to the VNCCursor value 0.
            this.cbCursor.Items.Clear();
            this.cbCursor.Items.Add(prileno.vRDCommonLib.Properties.Resources.ConnectionVNCProperties_Cursor_TrackLocally_Text);
            this.cbCursor.Items.Add(prileno.vRDCommonLib.Properties.Resources.ConnectionVNCProperties_Cursor_RemoteDeal_Text);
            this.cbCursor.Items.Add(prileno.vRDCommonLib.Properties.Resources.ConnectionVNCProperties_Cursor_DontShow_Text);
            this.lblLocalCursor.Text = prileno.vRDCommonLib.Properties.Resources.ConnectionVNCProperties_LabelCursorShape_Text;
            this.cbLocalCursor.Items.Clear();
            this.cbLocalCursor.Items.Add(prileno.vRDCommonLib.Properties.Resources.ConnectionVNCProperties_CursorShape_NoCursor_Text);
            this.cbLocalCursor.Items.Add(prileno.vRDCommonLib.Properties.Resources.ConnectionVNCProperties_CursorShape_DotCursor_Text);
            this.cbLocalCursor.Items.Add(prileno.vRDCommonLib.Properties.Resources.ConnectionVNCProperties_CursorShape_NormalCursor_Text);
            this.chk3ButtonMouseEmulation.Text = prileno.vRDCommonLib.Properties.Resources.ConnectionVNCProperties_CheckBox3Button_Text;
            this.chkSwapMouseButtons.Text = prileno.vRDCommonLib.Properties.Resources.ConnectionVNCProperties_CheckBoxSwapButtons_Text;
            this.chkClipboard.Text = prileno.vRDCommonLib.Properties.Resources.ConnectionVNCProperties_CheckBoxClipboard_Text;
        }

        public ConnectionVNCParams Params
        {
            get
            {
                // With no item selected, SelectedIndex is -1, and that value is cast to the enum
                // unchanged.
                m_Params.Cursor = (VNCCursor)this.cbCursor.SelectedIndex;
                m_Params.CursorShape = (VNCCursorShape)this.cbLocalCursor.SelectedIndex;
                m_Params.Emulate3Button = this.chk3ButtonMouseEmulation.Checked;
                m_Params.SwapButtons = this.chkSwapMouseButtons.Checked;
                m_Params.Clipboard = this.chkClipboard.Checked;

                return m_Params;
            }
            set
            {
                m_Params = value;

                // value must be non-null. An enum value outside 0..2 makes ComboBox.SelectedIndex
                // throw ArgumentOutOfRangeException, and -1 clears the selection.
                this.cbCursor.SelectedIndex = (int)value.Cursor;
                this.cbLocalCursor.SelectedIndex = (int)value.CursorShape;
                this.chk3ButtonMouseEmulation.Checked = value.Emulate3Button;
                this.chkSwapMouseButtons.Checked = value.SwapButtons;
                this.chkClipboard.Checked = value.Clipboard;
            }
        }
    }

}
