namespace CloudAdminUI.Dialogs
{
    partial class SecurityGroupsAdministration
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

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.advTree1 = new DevComponents.AdvTree.AdvTree();
            this.columnHeaderName = new DevComponents.AdvTree.ColumnHeader();
            this.columnHeaderDescription = new DevComponents.AdvTree.ColumnHeader();
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.nodeConnector1 = new DevComponents.AdvTree.NodeConnector();
            this.elementStyle1 = new DevComponents.DotNetBar.ElementStyle();
            this.elementStyle2 = new DevComponents.DotNetBar.ElementStyle();
            this.elementStyle3 = new DevComponents.DotNetBar.ElementStyle();
            this.elementStyle4 = new DevComponents.DotNetBar.ElementStyle();
            this.elementStyle5 = new DevComponents.DotNetBar.ElementStyle();
            this.cell1 = new DevComponents.AdvTree.Cell();
            this.cell2 = new DevComponents.AdvTree.Cell();
            this.buttonXAdd = new DevComponents.DotNetBar.ButtonX();
            this.buttonItemAddSecurityGroup = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemAD = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemLocalUser = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemUsername = new DevComponents.DotNetBar.ButtonItem();
            this.buttonXRemove = new DevComponents.DotNetBar.ButtonX();
            this.buttonXClose = new DevComponents.DotNetBar.ButtonX();
            this.contextMenuBar1 = new DevComponents.DotNetBar.ContextMenuBar();
            this.buttonItem1 = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemAdd = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemAddSecurityGroup2 = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemAD2 = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemLocalUser2 = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemUsername2 = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemRename = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemRemove = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemDetails = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemCopy = new DevComponents.DotNetBar.ButtonItem();
            this.buttonXDetails = new DevComponents.DotNetBar.ButtonX();
            this.buttonXCopy = new DevComponents.DotNetBar.ButtonX();
            ((System.ComponentModel.ISupportInitialize)(this.advTree1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.contextMenuBar1)).BeginInit();
            this.SuspendLayout();
            // 
            // advTree1
            // 
            this.advTree1.AccessibleRole = System.Windows.Forms.AccessibleRole.Outline;
            this.advTree1.AllowDrop = true;
            this.advTree1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.advTree1.BackColor = System.Drawing.SystemColors.Window;
            this.advTree1.BackgroundStyle.Class = "TreeBorderKey";
            this.advTree1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.advTree1.CellEdit = true;
            this.advTree1.Columns.Add(this.columnHeaderName);
            this.advTree1.Columns.Add(this.columnHeaderDescription);
            this.contextMenuBar1.SetContextMenuEx(this.advTree1, this.buttonItem1);
            this.advTree1.DragDropEnabled = false;
            this.advTree1.ImageList = this.imageList1;
            this.advTree1.LicenseKey = "YOUR-LICENSE-KEY";
            this.advTree1.Location = new System.Drawing.Point(10, 10);
            this.advTree1.MultiSelect = true;
            this.advTree1.Name = "advTree1";
            this.advTree1.NodesConnector = this.nodeConnector1;
            this.advTree1.NodeStyle = this.elementStyle1;
            this.advTree1.PathSeparator = ";";
            this.advTree1.Size = new System.Drawing.Size(611, 255);
            this.advTree1.Styles.Add(this.elementStyle1);
            this.advTree1.Styles.Add(this.elementStyle2);
            this.advTree1.Styles.Add(this.elementStyle3);
            this.advTree1.Styles.Add(this.elementStyle4);
            this.advTree1.Styles.Add(this.elementStyle5);
            this.advTree1.TabIndex = 2;
            this.advTree1.Text = "advTree1";
            // 
            // columnHeaderName
            // 
            this.columnHeaderName.Name = "columnHeaderName";
            this.columnHeaderName.Text = "Name";
            this.columnHeaderName.Width.Absolute = 250;
            this.columnHeaderName.Width.Relative = 50;
            // 
            // columnHeaderDescription
            // 
            this.columnHeaderDescription.Name = "columnHeaderDescription";
            this.columnHeaderDescription.Text = "Description";
            this.columnHeaderDescription.Width.Absolute = 300;
            this.columnHeaderDescription.Width.Relative = 50;
            // 
            // imageList1
            // 
            this.imageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit;
            this.imageList1.ImageSize = new System.Drawing.Size(16, 16);
            this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
            // 
            // nodeConnector1
            // 
            this.nodeConnector1.LineColor = System.Drawing.SystemColors.ControlText;
            // 
            // elementStyle1
            // 
            this.elementStyle1.Class = "";
            this.elementStyle1.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.elementStyle1.Name = "elementStyle1";
            this.elementStyle1.TextColor = System.Drawing.SystemColors.ControlText;
            // 
            // elementStyle2
            // 
            this.elementStyle2.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(221)))), ((int)(((byte)(230)))), ((int)(((byte)(247)))));
            this.elementStyle2.BackColor2 = System.Drawing.Color.FromArgb(((int)(((byte)(138)))), ((int)(((byte)(168)))), ((int)(((byte)(228)))));
            this.elementStyle2.BackColorGradientAngle = 90;
            this.elementStyle2.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.elementStyle2.BorderBottomWidth = 1;
            this.elementStyle2.BorderColor = System.Drawing.Color.DarkGray;
            this.elementStyle2.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.elementStyle2.BorderLeftWidth = 1;
            this.elementStyle2.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.elementStyle2.BorderRightWidth = 1;
            this.elementStyle2.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.elementStyle2.BorderTopWidth = 1;
            this.elementStyle2.Class = "";
            this.elementStyle2.CornerDiameter = 4;
            this.elementStyle2.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.elementStyle2.Description = "Blue";
            this.elementStyle2.Name = "elementStyle2";
            this.elementStyle2.PaddingBottom = 1;
            this.elementStyle2.PaddingLeft = 1;
            this.elementStyle2.PaddingRight = 1;
            this.elementStyle2.PaddingTop = 1;
            this.elementStyle2.TextColor = System.Drawing.Color.Black;
            // 
            // elementStyle3
            // 
            this.elementStyle3.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(77)))), ((int)(((byte)(108)))), ((int)(((byte)(152)))));
            this.elementStyle3.BackColor2 = System.Drawing.Color.Navy;
            this.elementStyle3.BackColorGradientAngle = 90;
            this.elementStyle3.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.elementStyle3.BorderBottomWidth = 1;
            this.elementStyle3.BorderColor = System.Drawing.Color.Navy;
            this.elementStyle3.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.elementStyle3.BorderLeftWidth = 1;
            this.elementStyle3.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.elementStyle3.BorderRightWidth = 1;
            this.elementStyle3.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.elementStyle3.BorderTopWidth = 1;
            this.elementStyle3.Class = "";
            this.elementStyle3.CornerDiameter = 4;
            this.elementStyle3.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.elementStyle3.Description = "BlueNight";
            this.elementStyle3.Name = "elementStyle3";
            this.elementStyle3.PaddingBottom = 1;
            this.elementStyle3.PaddingLeft = 1;
            this.elementStyle3.PaddingRight = 1;
            this.elementStyle3.PaddingTop = 1;
            this.elementStyle3.TextColor = System.Drawing.Color.White;
            // 
            // elementStyle4
            // 
            this.elementStyle4.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(244)))), ((int)(((byte)(213)))));
            this.elementStyle4.BackColor2 = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(216)))), ((int)(((byte)(105)))));
            this.elementStyle4.BackColorGradientAngle = 90;
            this.elementStyle4.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.elementStyle4.BorderBottomWidth = 1;
            this.elementStyle4.BorderColor = System.Drawing.Color.DarkGray;
            this.elementStyle4.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.elementStyle4.BorderLeftWidth = 1;
            this.elementStyle4.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.elementStyle4.BorderRightWidth = 1;
            this.elementStyle4.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.elementStyle4.BorderTopWidth = 1;
            this.elementStyle4.Class = "";
            this.elementStyle4.CornerDiameter = 4;
            this.elementStyle4.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.elementStyle4.Description = "Yellow";
            this.elementStyle4.Name = "elementStyle4";
            this.elementStyle4.PaddingBottom = 1;
            this.elementStyle4.PaddingLeft = 1;
            this.elementStyle4.PaddingRight = 1;
            this.elementStyle4.PaddingTop = 1;
            this.elementStyle4.TextColor = System.Drawing.Color.Black;
            // 
            // elementStyle5
            // 
            this.elementStyle5.Class = "";
            this.elementStyle5.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.elementStyle5.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.elementStyle5.Name = "elementStyle5";
            // 
            // cell1
            // 
            this.cell1.Name = "cell1";
            this.cell1.StyleMouseOver = null;
            this.cell1.Text = "Allow everything on all computers";
            // 
            // cell2
            // 
            this.cell2.Name = "cell2";
            this.cell2.StyleMouseOver = null;
            this.cell2.Text = "Allow to connect to all machines without any changes";
            // 
            // buttonXAdd
            // 
            this.buttonXAdd.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonXAdd.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.buttonXAdd.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.buttonXAdd.Location = new System.Drawing.Point(10, 273);
            this.buttonXAdd.Name = "buttonXAdd";
            this.buttonXAdd.Size = new System.Drawing.Size(90, 23);
            this.buttonXAdd.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.buttonXAdd.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.buttonItemAddSecurityGroup,
            this.buttonItemAD,
            this.buttonItemLocalUser,
            this.buttonItemUsername});
            this.buttonXAdd.TabIndex = 3;
            this.buttonXAdd.Text = "Add...";
            this.buttonXAdd.Click += new System.EventHandler(this.buttonXAdd_Click);
            // 
            // buttonItemAddSecurityGroup
            // 
            this.buttonItemAddSecurityGroup.Name = "buttonItemAddSecurityGroup";
            this.buttonItemAddSecurityGroup.Text = "Security Group";
            this.buttonItemAddSecurityGroup.Click += new System.EventHandler(this.buttonItemAddSecurityGroup_Click);
            // 
            // buttonItemAD
            // 
            this.buttonItemAD.BeginGroup = true;
            this.buttonItemAD.Name = "buttonItemAD";
            this.buttonItemAD.Text = "Active Directory User/Group";
            this.buttonItemAD.Click += new System.EventHandler(this.buttonItemAD_Click);
            // 
            // buttonItemLocalUser
            // 
            this.buttonItemLocalUser.Name = "buttonItemLocalUser";
            this.buttonItemLocalUser.Text = "Local User Account";
            this.buttonItemLocalUser.Click += new System.EventHandler(this.buttonItemLocalUser_Click);
            // 
            // buttonItemUsername
            // 
            this.buttonItemUsername.Name = "buttonItemUsername";
            this.buttonItemUsername.Text = "Internal Username";
            this.buttonItemUsername.Click += new System.EventHandler(this.buttonItemUsername_Click);
            // 
            // buttonXRemove
            // 
            this.buttonXRemove.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonXRemove.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.buttonXRemove.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.buttonXRemove.Location = new System.Drawing.Point(106, 273);
            this.buttonXRemove.Name = "buttonXRemove";
            this.buttonXRemove.Size = new System.Drawing.Size(80, 23);
            this.buttonXRemove.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.buttonXRemove.TabIndex = 4;
            this.buttonXRemove.Text = "Remove";
            this.buttonXRemove.Click += new System.EventHandler(this.buttonXRemove_Click);
            // 
            // buttonXClose
            // 
            this.buttonXClose.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonXClose.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonXClose.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.buttonXClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.buttonXClose.Location = new System.Drawing.Point(541, 273);
            this.buttonXClose.Name = "buttonXClose";
            this.buttonXClose.Size = new System.Drawing.Size(80, 23);
            this.buttonXClose.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.buttonXClose.TabIndex = 5;
            this.buttonXClose.Text = "Close";
            // 
            // contextMenuBar1
            // 
            this.contextMenuBar1.AntiAlias = true;
            this.contextMenuBar1.Items.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.buttonItem1});
            this.contextMenuBar1.Location = new System.Drawing.Point(325, 264);
            this.contextMenuBar1.Name = "contextMenuBar1";
            this.contextMenuBar1.Size = new System.Drawing.Size(75, 25);
            this.contextMenuBar1.Stretch = true;
            this.contextMenuBar1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.contextMenuBar1.TabIndex = 6;
            this.contextMenuBar1.TabStop = false;
            this.contextMenuBar1.Text = "contextMenuBar1";
            // 
            // buttonItem1
            // 
            this.buttonItem1.AutoExpandOnClick = true;
            this.buttonItem1.Name = "buttonItem1";
            this.buttonItem1.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.buttonItemAdd,
            this.buttonItemRename,
            this.buttonItemRemove,
            this.buttonItemDetails,
            this.buttonItemCopy});
            this.buttonItem1.Text = "buttonItem1";
            // 
            // buttonItemAdd
            // 
            this.buttonItemAdd.Name = "buttonItemAdd";
            this.buttonItemAdd.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.buttonItemAddSecurityGroup2,
            this.buttonItemAD2,
            this.buttonItemLocalUser2,
            this.buttonItemUsername2});
            this.buttonItemAdd.Text = "Add";
            // 
            // buttonItemAddSecurityGroup2
            // 
            this.buttonItemAddSecurityGroup2.Name = "buttonItemAddSecurityGroup2";
            this.buttonItemAddSecurityGroup2.Text = "SecurityGroup";
            this.buttonItemAddSecurityGroup2.Click += new System.EventHandler(this.buttonItemAddSecurityGroup2_Click);
            // 
            // buttonItemAD2
            // 
            this.buttonItemAD2.BeginGroup = true;
            this.buttonItemAD2.Name = "buttonItemAD2";
            this.buttonItemAD2.Text = "Active Dir";
            this.buttonItemAD2.Click += new System.EventHandler(this.buttonItemAD2_Click);
            // 
            // buttonItemLocalUser2
            // 
            this.buttonItemLocalUser2.Name = "buttonItemLocalUser2";
            this.buttonItemLocalUser2.Text = "Local User Account";
            this.buttonItemLocalUser2.Click += new System.EventHandler(this.buttonItemLocalUser2_Click);
            // 
            // buttonItemUsername2
            // 
            this.buttonItemUsername2.Name = "buttonItemUsername2";
            this.buttonItemUsername2.Text = "Internal Username";
            this.buttonItemUsername2.Click += new System.EventHandler(this.buttonItemUsername2_Click);
            // 
            // buttonItemRename
            // 
            this.buttonItemRename.Name = "buttonItemRename";
            this.buttonItemRename.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F2);
            this.buttonItemRename.Text = "Rename";
            this.buttonItemRename.Click += new System.EventHandler(this.buttonItemRename_Click);
            // 
            // buttonItemRemove
            // 
            this.buttonItemRemove.Name = "buttonItemRemove";
            this.buttonItemRemove.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.Del);
            this.buttonItemRemove.Text = "Remove";
            this.buttonItemRemove.Click += new System.EventHandler(this.buttonItemRemove_Click);
            // 
            // buttonItemDetails
            // 
            this.buttonItemDetails.Name = "buttonItemDetails";
            this.buttonItemDetails.Shortcuts.Add((DevComponents.DotNetBar.eShortcut)(System.Windows.Forms.Keys.Alt | System.Windows.Forms.Keys.Enter));
            this.buttonItemDetails.Text = "Details";
            this.buttonItemDetails.Click += new System.EventHandler(this.buttonItemDetails_Click);
            // 
            // buttonItemCopy
            // 
            this.buttonItemCopy.BeginGroup = true;
            this.buttonItemCopy.Name = "buttonItemCopy";
            this.buttonItemCopy.Text = "Copy";
            this.buttonItemCopy.Click += new System.EventHandler(this.buttonXCopy_Click);
            // 
            // buttonXDetails
            // 
            this.buttonXDetails.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonXDetails.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.buttonXDetails.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.buttonXDetails.Location = new System.Drawing.Point(192, 273);
            this.buttonXDetails.Name = "buttonXDetails";
            this.buttonXDetails.Size = new System.Drawing.Size(80, 23);
            this.buttonXDetails.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.buttonXDetails.TabIndex = 7;
            this.buttonXDetails.Text = "Details...";
            this.buttonXDetails.Click += new System.EventHandler(this.buttonXDetails_Click);
            // 
            // buttonXCopy
            // 
            this.buttonXCopy.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonXCopy.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.buttonXCopy.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.buttonXCopy.Location = new System.Drawing.Point(278, 273);
            this.buttonXCopy.Name = "buttonXCopy";
            this.buttonXCopy.Size = new System.Drawing.Size(80, 23);
            this.buttonXCopy.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.buttonXCopy.TabIndex = 8;
            this.buttonXCopy.Text = "Copy";
            this.buttonXCopy.Click += new System.EventHandler(this.buttonXCopy_Click);
            // 
            // SecurityGroupsAdministration
            // 
            this.AcceptButton = this.buttonXDetails;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.buttonXClose;
            this.ClientSize = new System.Drawing.Size(631, 304);
            this.Controls.Add(this.buttonXCopy);
            this.Controls.Add(this.buttonXDetails);
            this.Controls.Add(this.contextMenuBar1);
            this.Controls.Add(this.buttonXClose);
            this.Controls.Add(this.buttonXRemove);
            this.Controls.Add(this.buttonXAdd);
            this.Controls.Add(this.advTree1);
            this.DoubleBuffered = true;
            this.HelpButton = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "SecurityGroupsAdministration";
            this.Padding = new System.Windows.Forms.Padding(10);
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "DialogSecurityGroups";
            ((System.ComponentModel.ISupportInitialize)(this.advTree1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.contextMenuBar1)).EndInit();
            this.ResumeLayout(false);

        }

        private DevComponents.AdvTree.AdvTree advTree1;
        private DevComponents.AdvTree.ColumnHeader columnHeaderName;
        private DevComponents.AdvTree.ColumnHeader columnHeaderDescription;
        private DevComponents.AdvTree.NodeConnector nodeConnector1;
        private DevComponents.DotNetBar.ElementStyle elementStyle1;
        private DevComponents.DotNetBar.ButtonX buttonXAdd;
        private DevComponents.DotNetBar.ButtonX buttonXRemove;
        private DevComponents.DotNetBar.ButtonX buttonXClose;
        private DevComponents.AdvTree.Cell cell1;
        private DevComponents.AdvTree.Cell cell2;
        private DevComponents.DotNetBar.ElementStyle elementStyle4;
        private DevComponents.DotNetBar.ElementStyle elementStyle2;
        private DevComponents.DotNetBar.ElementStyle elementStyle3;
        private System.Windows.Forms.ImageList imageList1;
        private DevComponents.DotNetBar.ContextMenuBar contextMenuBar1;
        private DevComponents.DotNetBar.ButtonItem buttonItem1;
        private DevComponents.DotNetBar.ButtonItem buttonItemAdd;
        private DevComponents.DotNetBar.ButtonItem buttonItemRename;
        private DevComponents.DotNetBar.ButtonItem buttonItemRemove;
        private DevComponents.DotNetBar.ButtonItem buttonItemAD;
        private DevComponents.DotNetBar.ButtonItem buttonItemLocalUser;
        private DevComponents.DotNetBar.ButtonItem buttonItemUsername;
        private DevComponents.DotNetBar.ButtonX buttonXDetails;
        private DevComponents.DotNetBar.ButtonItem buttonItemDetails;
        private DevComponents.DotNetBar.ButtonItem buttonItemAddSecurityGroup;
        private DevComponents.DotNetBar.ElementStyle elementStyle5;
        private DevComponents.DotNetBar.ButtonItem buttonItemAddSecurityGroup2;
        private DevComponents.DotNetBar.ButtonItem buttonItemAD2;
        private DevComponents.DotNetBar.ButtonItem buttonItemLocalUser2;
        private DevComponents.DotNetBar.ButtonItem buttonItemUsername2;
        private DevComponents.DotNetBar.ButtonItem buttonItemCopy;
        private DevComponents.DotNetBar.ButtonX buttonXCopy;
    }
}
