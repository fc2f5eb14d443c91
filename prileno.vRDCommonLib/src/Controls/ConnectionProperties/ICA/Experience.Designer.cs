namespace prileno.vRDCommonLib.Controls.ConnectionProperties.ICA
{
    partial class Experience
    {
        /// <summary> 
        /// Erforderliche Designervariable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Vom Komponenten-Designer generierter Code

        /// <summary> 
        /// Erforderliche Methode für die Designerunterstützung. 
        /// Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
        /// </summary>
        private void InitializeComponent()
        {
            this.lblColorDepth = new System.Windows.Forms.Label();
            this.m_cbBitmapCaching = new System.Windows.Forms.CheckBox();
            this.m_cbColorDepth = new System.Windows.Forms.ComboBox();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.checkBoxX6 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.lblAppearance = new DevComponents.DotNetBar.LabelX();
            this.lblAllow = new DevComponents.DotNetBar.LabelX();
            this.m_cbSmartSizing = new System.Windows.Forms.CheckBox();
            this.m_cbCompression = new System.Windows.Forms.CheckBox();
            this.m_cbQueue = new System.Windows.Forms.CheckBox();
            this.m_cbSessionReliability = new System.Windows.Forms.CheckBox();
            this.checkBoxX4 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX1 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX2 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX3 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.checkBoxX5 = new DevComponents.DotNetBar.Controls.CheckBoxX();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // lblColorDepth
            // 
            this.lblColorDepth.AutoSize = true;
            this.lblColorDepth.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblColorDepth.Location = new System.Drawing.Point(28, 35);
            this.lblColorDepth.Name = "lblColorDepth";
            this.lblColorDepth.Size = new System.Drawing.Size(124, 27);
            this.lblColorDepth.TabIndex = 1;
            this.lblColorDepth.Text = "Color depth:";
            this.lblColorDepth.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // m_cbBitmapCaching
            // 
            this.m_cbBitmapCaching.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.m_cbBitmapCaching, 2);
            this.m_cbBitmapCaching.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_cbBitmapCaching.Enabled = false;
            this.m_cbBitmapCaching.Location = new System.Drawing.Point(28, 154);
            this.m_cbBitmapCaching.Name = "m_cbBitmapCaching";
            this.m_cbBitmapCaching.Size = new System.Drawing.Size(400, 21);
            this.m_cbBitmapCaching.TabIndex = 6;
            this.m_cbBitmapCaching.Text = "Bitmap Caching";
            this.m_cbBitmapCaching.Visible = false;
            // 
            // m_cbColorDepth
            // 
            this.m_cbColorDepth.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_cbColorDepth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.m_cbColorDepth.FormattingEnabled = true;
            this.m_cbColorDepth.Location = new System.Drawing.Point(158, 38);
            this.m_cbColorDepth.Name = "m_cbColorDepth";
            this.m_cbColorDepth.Size = new System.Drawing.Size(270, 21);
            this.m_cbColorDepth.TabIndex = 2;
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.AutoScroll = true;
            this.tableLayoutPanel1.AutoSize = true;
            this.tableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.tableLayoutPanel1.ColumnCount = 4;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 25F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 130F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX6, 0, 7);
            this.tableLayoutPanel1.Controls.Add(this.lblColorDepth, 1, 1);
            this.tableLayoutPanel1.Controls.Add(this.m_cbBitmapCaching, 1, 5);
            this.tableLayoutPanel1.Controls.Add(this.m_cbColorDepth, 2, 1);
            this.tableLayoutPanel1.Controls.Add(this.lblAppearance, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.lblAllow, 0, 3);
            this.tableLayoutPanel1.Controls.Add(this.m_cbSmartSizing, 1, 2);
            this.tableLayoutPanel1.Controls.Add(this.m_cbCompression, 1, 4);
            this.tableLayoutPanel1.Controls.Add(this.m_cbQueue, 1, 6);
            this.tableLayoutPanel1.Controls.Add(this.m_cbSessionReliability, 1, 7);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX4, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX1, 0, 2);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX2, 0, 4);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX3, 0, 5);
            this.tableLayoutPanel1.Controls.Add(this.checkBoxX5, 0, 6);
            this.tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel1.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 9;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel1.Size = new System.Drawing.Size(431, 234);
            this.tableLayoutPanel1.TabIndex = 0;
            // 
            // checkBoxX6
            // 
            this.checkBoxX6.BackColor = System.Drawing.Color.FromArgb(255, 192, 128);
            // 
            // 
            // 
            this.checkBoxX6.BackgroundStyle.Class = "";
            this.checkBoxX6.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX6.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX6.Location = new System.Drawing.Point(3, 208);
            this.checkBoxX6.Name = "checkBoxX6";
            this.checkBoxX6.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX6.Style = DevComponents.DotNetBar.eDotNetBarStyle.VS2005;
            this.checkBoxX6.TabIndex = 19;
            this.checkBoxX6.Tag = "MultiEdit:ICASessionReliability";
            this.checkBoxX6.TextVisible = false;
            this.checkBoxX6.Visible = false;
            // 
            // lblAppearance
            // 
            // 
            // 
            // 
            this.lblAppearance.BackgroundStyle.Class = "";
            this.lblAppearance.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.tableLayoutPanel1.SetColumnSpan(this.lblAppearance, 3);
            this.lblAppearance.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblAppearance.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblAppearance.Location = new System.Drawing.Point(3, 3);
            this.lblAppearance.Name = "lblAppearance";
            this.lblAppearance.Size = new System.Drawing.Size(425, 29);
            this.lblAppearance.TabIndex = 0;
            this.lblAppearance.Text = "Appearance";
            // 
            // lblAllow
            // 
            // 
            // 
            // 
            this.lblAllow.BackgroundStyle.Class = "";
            this.lblAllow.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.tableLayoutPanel1.SetColumnSpan(this.lblAllow, 3);
            this.lblAllow.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblAllow.Enabled = false;
            this.lblAllow.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblAllow.Location = new System.Drawing.Point(3, 92);
            this.lblAllow.Name = "lblAllow";
            this.lblAllow.Size = new System.Drawing.Size(425, 29);
            this.lblAllow.TabIndex = 4;
            this.lblAllow.Text = "Allow the following";
            this.lblAllow.Visible = false;
            // 
            // m_cbSmartSizing
            // 
            this.m_cbSmartSizing.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.m_cbSmartSizing, 2);
            this.m_cbSmartSizing.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_cbSmartSizing.Location = new System.Drawing.Point(28, 65);
            this.m_cbSmartSizing.Name = "m_cbSmartSizing";
            this.m_cbSmartSizing.Size = new System.Drawing.Size(400, 21);
            this.m_cbSmartSizing.TabIndex = 3;
            this.m_cbSmartSizing.Text = "Smart Sizing";
            this.m_cbSmartSizing.UseVisualStyleBackColor = true;
            // 
            // m_cbCompression
            // 
            this.m_cbCompression.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.m_cbCompression, 2);
            this.m_cbCompression.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_cbCompression.Enabled = false;
            this.m_cbCompression.Location = new System.Drawing.Point(28, 127);
            this.m_cbCompression.Name = "m_cbCompression";
            this.m_cbCompression.Size = new System.Drawing.Size(400, 21);
            this.m_cbCompression.TabIndex = 5;
            this.m_cbCompression.Text = "Use data compression";
            this.m_cbCompression.UseVisualStyleBackColor = true;
            this.m_cbCompression.Visible = false;
            // 
            // m_cbQueue
            // 
            this.m_cbQueue.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.m_cbQueue, 2);
            this.m_cbQueue.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_cbQueue.Enabled = false;
            this.m_cbQueue.Location = new System.Drawing.Point(28, 181);
            this.m_cbQueue.Name = "m_cbQueue";
            this.m_cbQueue.Size = new System.Drawing.Size(400, 21);
            this.m_cbQueue.TabIndex = 7;
            this.m_cbQueue.Text = "Queue mouse movements and keystrokes";
            this.m_cbQueue.UseVisualStyleBackColor = true;
            this.m_cbQueue.Visible = false;
            // 
            // m_cbSessionReliability
            // 
            this.m_cbSessionReliability.AutoSize = true;
            this.tableLayoutPanel1.SetColumnSpan(this.m_cbSessionReliability, 2);
            this.m_cbSessionReliability.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_cbSessionReliability.Enabled = false;
            this.m_cbSessionReliability.Location = new System.Drawing.Point(28, 208);
            this.m_cbSessionReliability.Name = "m_cbSessionReliability";
            this.m_cbSessionReliability.Size = new System.Drawing.Size(400, 21);
            this.m_cbSessionReliability.TabIndex = 8;
            this.m_cbSessionReliability.Text = "Enable session reliability";
            this.m_cbSessionReliability.UseVisualStyleBackColor = true;
            this.m_cbSessionReliability.Visible = false;
            // 
            // checkBoxX4
            // 
            this.checkBoxX4.BackColor = System.Drawing.Color.FromArgb(255, 192, 128);
            // 
            // 
            // 
            this.checkBoxX4.BackgroundStyle.Class = "";
            this.checkBoxX4.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX4.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX4.Location = new System.Drawing.Point(3, 38);
            this.checkBoxX4.Name = "checkBoxX4";
            this.checkBoxX4.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX4.Style = DevComponents.DotNetBar.eDotNetBarStyle.VS2005;
            this.checkBoxX4.TabIndex = 14;
            this.checkBoxX4.Tag = "MultiEdit:ICAColorDepth";
            this.checkBoxX4.TextVisible = false;
            this.checkBoxX4.Visible = false;
            // 
            // checkBoxX1
            // 
            this.checkBoxX1.BackColor = System.Drawing.Color.FromArgb(255, 192, 128);
            // 
            // 
            // 
            this.checkBoxX1.BackgroundStyle.Class = "";
            this.checkBoxX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX1.Location = new System.Drawing.Point(3, 65);
            this.checkBoxX1.Name = "checkBoxX1";
            this.checkBoxX1.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX1.Style = DevComponents.DotNetBar.eDotNetBarStyle.VS2005;
            this.checkBoxX1.TabIndex = 15;
            this.checkBoxX1.Tag = "MultiEdit:ICASmartSizing";
            this.checkBoxX1.TextVisible = false;
            this.checkBoxX1.Visible = false;
            // 
            // checkBoxX2
            // 
            this.checkBoxX2.BackColor = System.Drawing.Color.FromArgb(255, 192, 128);
            // 
            // 
            // 
            this.checkBoxX2.BackgroundStyle.Class = "";
            this.checkBoxX2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX2.Location = new System.Drawing.Point(3, 127);
            this.checkBoxX2.Name = "checkBoxX2";
            this.checkBoxX2.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX2.Style = DevComponents.DotNetBar.eDotNetBarStyle.VS2005;
            this.checkBoxX2.TabIndex = 16;
            this.checkBoxX2.Tag = "MultiEdit:ICACompression";
            this.checkBoxX2.TextVisible = false;
            this.checkBoxX2.Visible = false;
            // 
            // checkBoxX3
            // 
            this.checkBoxX3.BackColor = System.Drawing.Color.FromArgb(255, 192, 128);
            // 
            // 
            // 
            this.checkBoxX3.BackgroundStyle.Class = "";
            this.checkBoxX3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX3.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX3.Location = new System.Drawing.Point(3, 154);
            this.checkBoxX3.Name = "checkBoxX3";
            this.checkBoxX3.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX3.Style = DevComponents.DotNetBar.eDotNetBarStyle.VS2005;
            this.checkBoxX3.TabIndex = 17;
            this.checkBoxX3.Tag = "MultiEdit:ICABitmapCaching";
            this.checkBoxX3.TextVisible = false;
            this.checkBoxX3.Visible = false;
            // 
            // checkBoxX5
            // 
            this.checkBoxX5.BackColor = System.Drawing.Color.FromArgb(255, 192, 128);
            // 
            // 
            // 
            this.checkBoxX5.BackgroundStyle.Class = "";
            this.checkBoxX5.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.checkBoxX5.Dock = System.Windows.Forms.DockStyle.Fill;
            this.checkBoxX5.Location = new System.Drawing.Point(3, 181);
            this.checkBoxX5.Name = "checkBoxX5";
            this.checkBoxX5.Size = new System.Drawing.Size(19, 21);
            this.checkBoxX5.Style = DevComponents.DotNetBar.eDotNetBarStyle.VS2005;
            this.checkBoxX5.TabIndex = 18;
            this.checkBoxX5.Tag = "MultiEdit:ICAQueue";
            this.checkBoxX5.TextVisible = false;
            this.checkBoxX5.Visible = false;
            // 
            // Experience
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoScroll = true;
            this.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "Experience";
            this.Size = new System.Drawing.Size(431, 234);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        public bool MultiEdit
        {
            get
            {
                return m_MultiEdit;
            }
            set
            {
                this.m_MultiEdit = value;

                if (!m_MultiEdit)
                {
                    tableLayoutPanel1.ColumnStyles[0].Width = 15f;
                    return;
                }

                tableLayoutPanel1.ColumnStyles[0].Width = 25f;
                Helper.MultiEditHelper.SetMultiEditCheckBoxes(this, m_MultiEdit);
            }
        }
        #endregion

        private System.Windows.Forms.Label lblColorDepth;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private System.Windows.Forms.CheckBox m_cbBitmapCaching;
        private System.Windows.Forms.ComboBox m_cbColorDepth;
        private DevComponents.DotNetBar.LabelX lblAppearance;
        private DevComponents.DotNetBar.LabelX lblAllow;
        private System.Windows.Forms.CheckBox m_cbSmartSizing;
        private System.Windows.Forms.CheckBox m_cbCompression;
        private System.Windows.Forms.CheckBox m_cbQueue;
        private System.Windows.Forms.CheckBox m_cbSessionReliability;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX6;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX4;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX1;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX2;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX3;
        private DevComponents.DotNetBar.Controls.CheckBoxX checkBoxX5;
    }
}
