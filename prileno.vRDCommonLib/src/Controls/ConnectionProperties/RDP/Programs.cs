/*
 * A WinForms user control edits whether an RDP connection starts a program on connect, and which
 * program path and working folder it uses. The Params setter pushes a settings object into the
 * check box and text boxes, then reapplies which fields are enabled. The getter copies the control
 * values back into that same object and returns it. Every child control's LostFocus event reads
 * Params, so the held object picks up edits as focus moves. MultiEdit resizes the first layout
 * column, which holds hidden marker check boxes tagged "MultiEdit:...".
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using DevComponents.DotNetBar;
using DevComponents.DotNetBar.Controls;
using prileno.vRDCommonLib.Helper;
using prileno.vRDCommonLib.Params;
using prileno.vRDCommonLib.Properties;

namespace prileno.vRDCommonLib.Controls.ConnectionProperties.RDP
{
    public class Programs : UserControl
    {
        private IContainer components;
        private TableLayoutPanel tableLayoutPanel1;
        private LabelX lblStartProgram;
        private CheckBox chkStartProgram;
        private Label lblProgramPath;
        private Label lblStartingFolder;
        private TextBox txtProgramPath;
        private TextBox txtStartingFolder;
        private CheckBoxX checkBoxX1;
        private CheckBoxX checkBoxX2;
        private CheckBoxX checkBoxX9;
        /// <summary>
        /// The getter writes control values into this same instance and returns it, so a caller
        /// holding it sees later edits copied in on focus loss.
        /// </summary>
        private ConnectionRDPAdvancedParams m_Params;
        private bool m_MultiEdit;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null)) components.Dispose();
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.checkBoxX2 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.lblStartProgram = new DevComponents.DotNetBar.LabelX();
            this.chkStartProgram = new System.Windows.Forms.CheckBox();
            this.lblProgramPath = new System.Windows.Forms.Label();
            this.txtProgramPath = new System.Windows.Forms.TextBox();
            this.lblStartingFolder = new System.Windows.Forms.Label();
            this.txtStartingFolder = new System.Windows.Forms.TextBox();
            this.checkBoxX9 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX1 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.AutoScroll = true;
            this.tableLayoutPanel1.AutoSize = true;
            this.tableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.tableLayoutPanel1.ColumnCount = 5;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 25F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 227F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX2, 0, 3);
            this.tableLayoutPanel1.Controls.Add(this.lblStartProgram, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.chkStartProgram, 1, 1);
            this.tableLayoutPanel1.Controls.Add(this.lblProgramPath, 2, 2);
            this.tableLayoutPanel1.Controls.Add(this.txtProgramPath, 3, 2);
            this.tableLayoutPanel1.Controls.Add(this.lblStartingFolder, 2, 3);
            this.tableLayoutPanel1.Controls.Add(this.txtStartingFolder, 3, 3);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX9, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX1, 0, 2);
            this.tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel1.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanel1.Margin = new System.Windows.Forms.Padding(4);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 5;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel1.Size = new System.Drawing.Size(635, 156);
            this.tableLayoutPanel1.TabIndex = 0;
            // 
            // checkBoxX2
            // 
            this.checkBoxX2.BackColor = System.Drawing.Color.FromArgb(255, 192, 128);
            this.checkBoxX2.BackgroundStyle.Class = "";
            this.checkBoxX2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX2.Location = new System.Drawing.Point(3, 92);
            this.checkBoxX2.Name = "checkBoxX2";
            this.checkBoxX2.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX2.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.checkBoxX2.TabIndex = 23;
            this.checkBoxX2.Tag = "MultiEdit:RDPWorkDir";
            this.checkBoxX2.TextVisible = false;
            this.checkBoxX2.Visible = false;
            // 
            // lblStartProgram
            // 
            this.lblStartProgram.BackgroundStyle.Class = "";
            this.lblStartProgram.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.tableLayoutPanel1.SetColumnSpan(this.lblStartProgram, 4);
            this.lblStartProgram.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblStartProgram.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblStartProgram.Location = new System.Drawing.Point(3, 3);
            this.lblStartProgram.Name = "lblStartProgram";
            this.lblStartProgram.Size = new System.Drawing.Size(629, 29);
            this.lblStartProgram.TabIndex = 0;
            this.lblStartProgram.Text = "Start a program";
            // 
            // chkStartProgram
            // 
            this.chkStartProgram.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.chkStartProgram, 3);
            this.chkStartProgram.Dock = System.Windows.Forms.DockStyle.Fill;
            this.chkStartProgram.Location = new System.Drawing.Point(28, 38);
            this.chkStartProgram.Name = "chkStartProgram";
            this.chkStartProgram.Size = new System.Drawing.Size(604, 21);
            this.chkStartProgram.TabIndex = 1;
            this.chkStartProgram.Text = "Start the following program on connection:";
            this.chkStartProgram.UseVisualStyleBackColor = true;
            this.chkStartProgram.CheckedChanged += new System.EventHandler(this.chkStartProgram_CheckedChanged);
            // 
            // lblProgramPath
            // 
            this.lblProgramPath.AutoSize = true;
            this.lblProgramPath.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblProgramPath.Location = new System.Drawing.Point(48, 62);
            this.lblProgramPath.Name = "lblProgramPath";
            this.lblProgramPath.Size = new System.Drawing.Size(221, 27);
            this.lblProgramPath.TabIndex = 2;
            this.lblProgramPath.Text = "Program path and file name:";
            this.lblProgramPath.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // txtProgramPath
            // 
            this.txtProgramPath.Dock = System.Windows.Forms.DockStyle.Fill;
            this.txtProgramPath.Location = new System.Drawing.Point(275, 65);
            this.txtProgramPath.Name = "txtProgramPath";
            this.txtProgramPath.Size = new System.Drawing.Size(357, 20);
            this.txtProgramPath.TabIndex = 3;
            // 
            // lblStartingFolder
            // 
            this.lblStartingFolder.AutoSize = true;
            this.lblStartingFolder.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblStartingFolder.Location = new System.Drawing.Point(48, 89);
            this.lblStartingFolder.Name = "lblStartingFolder";
            this.lblStartingFolder.Size = new System.Drawing.Size(221, 27);
            this.lblStartingFolder.TabIndex = 4;
            this.lblStartingFolder.Text = "Start in the following folder:";
            this.lblStartingFolder.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // txtStartingFolder
            // 
            this.txtStartingFolder.Dock = System.Windows.Forms.DockStyle.Fill;
            this.txtStartingFolder.Location = new System.Drawing.Point(275, 92);
            this.txtStartingFolder.Name = "txtStartingFolder";
            this.txtStartingFolder.Size = new System.Drawing.Size(357, 20);
            this.txtStartingFolder.TabIndex = 5;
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
            this.checkBoxX9.TabIndex = 21;
            this.checkBoxX9.Tag = "MultiEdit:RDPUseStartProgram";
            this.checkBoxX9.TextVisible = false;
            this.checkBoxX9.Visible = false;
            // 
            // checkBoxX1
            // 
            this.checkBoxX1.BackColor = System.Drawing.Color.FromArgb(255, 192, 128);
            this.checkBoxX1.BackgroundStyle.Class = "";
            this.checkBoxX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX1.Location = new System.Drawing.Point(3, 65);
            this.checkBoxX1.Name = "checkBoxX1";
            this.checkBoxX1.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.checkBoxX1.TabIndex = 22;
            this.checkBoxX1.Tag = "MultiEdit:RDPStartProgram";
            this.checkBoxX1.TextVisible = false;
            this.checkBoxX1.Visible = false;
            // 
            // Programs
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.AutoScroll = true;
            this.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Margin = new System.Windows.Forms.Padding(4);
            this.Name = "Programs";
            this.Size = new System.Drawing.Size(635, 156);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        public bool MultiEdit
        {
            get { return m_MultiEdit; }
            set
            {
                m_MultiEdit = value;
                // Column 0 holds the marker check boxes: 15 wide when off, 25 when on. Only the
                // true branch calls the helper.
                if (m_MultiEdit == false)
                    this.tableLayoutPanel1.ColumnStyles[0].Width = 15;
                else
                {
                    this.tableLayoutPanel1.ColumnStyles[0].Width = 25;
                    MultiEditHelper.SetMultiEditCheckBoxes(this, m_MultiEdit);
                }
            }
        }

        public Programs()
        {
            InitializeComponent();
            LoadResources();
            m_Params = new ConnectionRDPAdvancedParams();
            // This runs after InitializeComponent so that every child control already exists to be
            // hooked.
            RegisterFocusLostHandlers(this.Controls);
        }

        private void RegisterFocusLostHandlers(Control.ControlCollection controls)
        {
            foreach (Control x in controls)
            {
                // Recursing first matters because the text boxes and check boxes sit inside
                // tableLayoutPanel1, not directly in this control's collection.
                RegisterFocusLostHandlers(x.Controls);
                x.LostFocus += new EventHandler(ValueChanged);
            }
        }

        private void ValueChanged(object sender, EventArgs e)
        {
            // Reading Params is done only for its side effect of copying the current control
            // values into m_Params. The local is never used.
            var param = this.Params;
        }

        private void LoadResources()
        {
            this.lblStartProgram.Text = Resources.ConnectionRDPAdvancedProperties_StartProgram_GroupBox_Text;
            this.lblProgramPath.Text = Resources.ConnectionRDPAdvancedProperties_StartProgram_StartProgram_Text;
            this.lblStartingFolder.Text = Resources.ConnectionRDPAdvancedProperties_StartProgram_WorkDir_Text;
            this.chkStartProgram.Text = Resources.ConnectionRDPAdvancedProperties_StartProgram_UseStartProgram_Text;
        }

        public ConnectionRDPAdvancedParams Params
        {
            get
            {
                m_Params.UseStartProgram = this.chkStartProgram.Checked;
                m_Params.StartProgram = this.txtProgramPath.Text;
                m_Params.WorkDir = this.txtStartingFolder.Text;
                return m_Params;
            }
            set
            {
                // The caller's object is kept as is, so later getter calls write into it. A null
                // value fails on the next line.
                m_Params = value;
                this.chkStartProgram.Checked = m_Params.UseStartProgram;
                this.txtProgramPath.Text = m_Params.StartProgram;
                this.txtStartingFolder.Text = m_Params.WorkDir;
                // Setting Checked to a value it already has raises no CheckedChanged, so the
                // enable state is refreshed by a direct call.
                this.chkStartProgram_CheckedChanged(this, new EventArgs());
            }
        }

        /// <summary>
        /// The path and folder fields and their labels are editable only while the start-program
        /// box is checked.
        /// </summary>
        private void chkStartProgram_CheckedChanged(object sender, EventArgs e)
        {
            if (this.chkStartProgram.Checked)
            {
                this.lblStartingFolder.Enabled = true;
                this.lblProgramPath.Enabled = true;
                this.txtStartingFolder.Enabled = true;
                this.txtProgramPath.Enabled = true;
            }
            else
            {
                this.lblStartingFolder.Enabled = false;
                this.lblProgramPath.Enabled = false;
                this.txtStartingFolder.Enabled = false;
                this.txtProgramPath.Enabled = false;
            }
        }
    }
}
