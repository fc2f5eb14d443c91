namespace CloudAdminUI.DockControls
{
    partial class LayoutsViewsControl
    {
        /// <summary> 
        /// Required designer variable.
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

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.panelSearch = new System.Windows.Forms.Panel();
            this.textBoxXSearch = new DevComponents.DotNetBar.Controls.TextBoxX();
            this.panel1 = new System.Windows.Forms.Panel();
            this.buttonXCollapse = new DevComponents.DotNetBar.ButtonX();
            this.panel2 = new System.Windows.Forms.Panel();
            this.buttonXExpand = new DevComponents.DotNetBar.ButtonX();
            this.panelTree = new System.Windows.Forms.Panel();
            this.panelSearch.SuspendLayout();
            this.panel1.SuspendLayout();
            this.panel2.SuspendLayout();
            this.SuspendLayout();
            // 
            // panelSearch
            // 
            this.panelSearch.Controls.Add(this.textBoxXSearch);
            this.panelSearch.Controls.Add(this.panel1);
            this.panelSearch.Controls.Add(this.panel2);
            this.panelSearch.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelSearch.Location = new System.Drawing.Point(0, 0);
            this.panelSearch.Name = "panelSearch";
            this.panelSearch.Size = new System.Drawing.Size(307, 20);
            this.panelSearch.TabIndex = 1;
            // 
            // textBoxXSearch
            // 
            this.textBoxXSearch.Border.Class = "TextBoxBorder";
            this.textBoxXSearch.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.textBoxXSearch.Dock = System.Windows.Forms.DockStyle.Fill;
            this.textBoxXSearch.Location = new System.Drawing.Point(0, 0);
            this.textBoxXSearch.Name = "textBoxXSearch";
            this.textBoxXSearch.Size = new System.Drawing.Size(257, 20);
            this.textBoxXSearch.TabIndex = 0;
            this.textBoxXSearch.WatermarkText = "Type search criteria";
            this.textBoxXSearch.TextChanged += new System.EventHandler(this.textBoxXSearch_TextChanged);
            // 
            // panel1
            // 
            this.panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panel1.Controls.Add(this.buttonXCollapse);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Right;
            this.panel1.Location = new System.Drawing.Point(257, 0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(25, 20);
            this.panel1.TabIndex = 5;
            // 
            // buttonXCollapse
            // 
            this.buttonXCollapse.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonXCollapse.BackColor = System.Drawing.SystemColors.Window;
            this.buttonXCollapse.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.buttonXCollapse.Dock = System.Windows.Forms.DockStyle.Fill;
            this.buttonXCollapse.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.buttonXCollapse.Location = new System.Drawing.Point(0, 0);
            this.buttonXCollapse.Name = "buttonXCollapse";
            this.buttonXCollapse.Shape = new DevComponents.DotNetBar.RoundRectangleShapeDescriptor(2);
            this.buttonXCollapse.Size = new System.Drawing.Size(23, 18);
            this.buttonXCollapse.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.buttonXCollapse.TabIndex = 5;
            this.buttonXCollapse.Text = "<<";
            this.buttonXCollapse.Click += new System.EventHandler(this.buttonXCollapse_Click);
            // 
            // panel2
            // 
            this.panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panel2.Controls.Add(this.buttonXExpand);
            this.panel2.Dock = System.Windows.Forms.DockStyle.Right;
            this.panel2.Location = new System.Drawing.Point(282, 0);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(25, 20);
            this.panel2.TabIndex = 6;
            // 
            // buttonXExpand
            // 
            this.buttonXExpand.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonXExpand.BackColor = System.Drawing.SystemColors.Window;
            this.buttonXExpand.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.buttonXExpand.Dock = System.Windows.Forms.DockStyle.Fill;
            this.buttonXExpand.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.buttonXExpand.Location = new System.Drawing.Point(0, 0);
            this.buttonXExpand.Name = "buttonXExpand";
            this.buttonXExpand.Shape = new DevComponents.DotNetBar.RoundRectangleShapeDescriptor(2);
            this.buttonXExpand.Size = new System.Drawing.Size(23, 18);
            this.buttonXExpand.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.buttonXExpand.TabIndex = 4;
            this.buttonXExpand.Text = ">>";
            this.buttonXExpand.Click += new System.EventHandler(this.buttonXExpand_Click);
            // 
            // panelTree
            // 
            this.panelTree.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelTree.Location = new System.Drawing.Point(0, 20);
            this.panelTree.Name = "panelTree";
            this.panelTree.Size = new System.Drawing.Size(307, 247);
            this.panelTree.TabIndex = 2;
            // 
            // NavigationControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panelTree);
            this.Controls.Add(this.panelSearch);
            this.Name = "NavigationControl";
            this.Size = new System.Drawing.Size(307, 267);
            this.panelSearch.ResumeLayout(false);
            this.panel1.ResumeLayout(false);
            this.panel2.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Panel panelSearch;
        private System.Windows.Forms.Panel panelTree;
        private DevComponents.DotNetBar.Controls.TextBoxX textBoxXSearch;
        private System.Windows.Forms.Panel panel2;
        private DevComponents.DotNetBar.ButtonX buttonXExpand;
        private System.Windows.Forms.Panel panel1;
        private DevComponents.DotNetBar.ButtonX buttonXCollapse;

    }
}
