namespace prileno.vRDControls.DockControls
{
    partial class FindInTreeViewControl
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

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            this.dataGridViewX1 = new DevComponents.DotNetBar.Controls.DataGridViewX();
            this.Id = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ObjectType = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.TypeImage = new System.Windows.Forms.DataGridViewImageColumn();
            this.ItemText = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ItemDescription = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.TypeText = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ItemPath = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.TreeNodeItem = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.contextMenuStrip1 = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.panelEx1 = new DevComponents.DotNetBar.PanelEx();
            this.buttonXStart = new DevComponents.DotNetBar.ButtonX();
            this.buttonXConnect = new DevComponents.DotNetBar.ButtonX();
            this.buttonXGoto = new DevComponents.DotNetBar.ButtonX();
            this.buttonXClear = new DevComponents.DotNetBar.ButtonX();
            this.panel3 = new System.Windows.Forms.Panel();
            this.comboBoxType = new System.Windows.Forms.ComboBox();
            this.labelType = new System.Windows.Forms.Label();
            this.panel2 = new System.Windows.Forms.Panel();
            this.comboBoxAttribute = new System.Windows.Forms.ComboBox();
            this.labelAttribute = new System.Windows.Forms.Label();
            this.panel1 = new System.Windows.Forms.Panel();
            this.textBoxItemFindWhat = new System.Windows.Forms.TextBox();
            this.labelFind = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridViewX1)).BeginInit();
            this.panelEx1.SuspendLayout();
            this.panel3.SuspendLayout();
            this.panel2.SuspendLayout();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // dataGridViewX1
            // 
            this.dataGridViewX1.AllowUserToAddRows = false;
            this.dataGridViewX1.AllowUserToDeleteRows = false;
            this.dataGridViewX1.AllowUserToOrderColumns = true;
            this.dataGridViewX1.AllowUserToResizeRows = false;
            this.dataGridViewX1.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.dataGridViewX1.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText;
            this.dataGridViewX1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dataGridViewX1.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.Id,
            this.ObjectType,
            this.TypeImage,
            this.ItemText,
            this.ItemDescription,
            this.TypeText,
            this.ItemPath,
            this.TreeNodeItem});
            this.dataGridViewX1.ContextMenuStrip = this.contextMenuStrip1;
            dataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle1.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.dataGridViewX1.DefaultCellStyle = dataGridViewCellStyle1;
            this.dataGridViewX1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.dataGridViewX1.GridColor = System.Drawing.Color.FromArgb(((int)(((byte)(208)))), ((int)(((byte)(215)))), ((int)(((byte)(229)))));
            this.dataGridViewX1.HighlightSelectedColumnHeaders = false;
            this.dataGridViewX1.Location = new System.Drawing.Point(0, 27);
            this.dataGridViewX1.Name = "dataGridViewX1";
            this.dataGridViewX1.ReadOnly = true;
            this.dataGridViewX1.RowHeadersWidth = 20;
            this.dataGridViewX1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dataGridViewX1.Size = new System.Drawing.Size(1084, 228);
            this.dataGridViewX1.TabIndex = 1;
            this.dataGridViewX1.CellDoubleClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dataGridViewX1_CellDoubleClick);
            // 
            // Id
            // 
            this.Id.DataPropertyName = "Id";
            this.Id.HeaderText = "Id";
            this.Id.Name = "Id";
            this.Id.ReadOnly = true;
            this.Id.Visible = false;
            // 
            // ObjectType
            // 
            this.ObjectType.DataPropertyName = "ObjectType";
            this.ObjectType.HeaderText = "ObjectType";
            this.ObjectType.Name = "ObjectType";
            this.ObjectType.ReadOnly = true;
            this.ObjectType.Visible = false;
            // 
            // TypeImage
            // 
            this.TypeImage.DataPropertyName = "TypeImage";
            this.TypeImage.HeaderText = "";
            this.TypeImage.MinimumWidth = 30;
            this.TypeImage.Name = "TypeImage";
            this.TypeImage.ReadOnly = true;
            this.TypeImage.Resizable = System.Windows.Forms.DataGridViewTriState.False;
            this.TypeImage.Width = 30;
            // 
            // ItemText
            // 
            this.ItemText.DataPropertyName = "DisplayName";
            this.ItemText.HeaderText = "Name";
            this.ItemText.MinimumWidth = 100;
            this.ItemText.Name = "ItemText";
            this.ItemText.ReadOnly = true;
            this.ItemText.Width = 180;
            // 
            // ItemDescription
            // 
            this.ItemDescription.DataPropertyName = "Description";
            this.ItemDescription.HeaderText = "Description";
            this.ItemDescription.MinimumWidth = 120;
            this.ItemDescription.Name = "ItemDescription";
            this.ItemDescription.ReadOnly = true;
            this.ItemDescription.Width = 200;
            // 
            // TypeText
            // 
            this.TypeText.DataPropertyName = "TypeText";
            this.TypeText.HeaderText = "Type";
            this.TypeText.Name = "TypeText";
            this.TypeText.ReadOnly = true;
            this.TypeText.Width = 160;
            // 
            // ItemPath
            // 
            this.ItemPath.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.ItemPath.DataPropertyName = "DisplayPath";
            this.ItemPath.HeaderText = "Path";
            this.ItemPath.Name = "ItemPath";
            this.ItemPath.ReadOnly = true;
            // 
            // TreeNodeItem
            // 
            this.TreeNodeItem.DataPropertyName = "TreeNodeItem";
            this.TreeNodeItem.HeaderText = "TreeNodeItem";
            this.TreeNodeItem.Name = "TreeNodeItem";
            this.TreeNodeItem.ReadOnly = true;
            this.TreeNodeItem.Visible = false;
            // 
            // contextMenuStrip1
            // 
            this.contextMenuStrip1.Name = "contextMenuStrip1";
            this.contextMenuStrip1.Size = new System.Drawing.Size(61, 4);
            // 
            // panelEx1
            // 
            this.panelEx1.CanvasColor = System.Drawing.SystemColors.Control;
            this.panelEx1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.panelEx1.Controls.Add(this.buttonXStart);
            this.panelEx1.Controls.Add(this.buttonXConnect);
            this.panelEx1.Controls.Add(this.buttonXGoto);
            this.panelEx1.Controls.Add(this.buttonXClear);
            this.panelEx1.Controls.Add(this.panel3);
            this.panelEx1.Controls.Add(this.labelType);
            this.panelEx1.Controls.Add(this.panel2);
            this.panelEx1.Controls.Add(this.labelAttribute);
            this.panelEx1.Controls.Add(this.panel1);
            this.panelEx1.Controls.Add(this.labelFind);
            this.panelEx1.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelEx1.Location = new System.Drawing.Point(0, 0);
            this.panelEx1.Name = "panelEx1";
            this.panelEx1.Size = new System.Drawing.Size(1084, 27);
            this.panelEx1.Style.Alignment = System.Drawing.StringAlignment.Center;
            this.panelEx1.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground;
            this.panelEx1.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2;
            this.panelEx1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine;
            this.panelEx1.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder;
            this.panelEx1.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText;
            this.panelEx1.Style.GradientAngle = 90;
            this.panelEx1.TabIndex = 0;
            // 
            // buttonXStart
            // 
            this.buttonXStart.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonXStart.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.buttonXStart.Dock = System.Windows.Forms.DockStyle.Left;
            this.buttonXStart.Location = new System.Drawing.Point(848, 0);
            this.buttonXStart.Name = "buttonXStart";
            this.buttonXStart.Padding = new System.Windows.Forms.Padding(5, 2, 0, 2);
            this.buttonXStart.Size = new System.Drawing.Size(85, 27);
            this.buttonXStart.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.buttonXStart.TabIndex = 9;
            this.buttonXStart.Text = "Start";
            this.buttonXStart.Click += new System.EventHandler(this.buttonXStart_Click);
            // 
            // buttonXConnect
            // 
            this.buttonXConnect.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonXConnect.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.buttonXConnect.Dock = System.Windows.Forms.DockStyle.Left;
            this.buttonXConnect.Location = new System.Drawing.Point(763, 0);
            this.buttonXConnect.Name = "buttonXConnect";
            this.buttonXConnect.Padding = new System.Windows.Forms.Padding(5, 2, 0, 2);
            this.buttonXConnect.Size = new System.Drawing.Size(85, 27);
            this.buttonXConnect.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.buttonXConnect.TabIndex = 8;
            this.buttonXConnect.Text = "Connect";
            this.buttonXConnect.Click += new System.EventHandler(this.buttonXConnect_Click);
            // 
            // buttonXGoto
            // 
            this.buttonXGoto.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonXGoto.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.buttonXGoto.Dock = System.Windows.Forms.DockStyle.Left;
            this.buttonXGoto.Location = new System.Drawing.Point(678, 0);
            this.buttonXGoto.Name = "buttonXGoto";
            this.buttonXGoto.Padding = new System.Windows.Forms.Padding(5, 2, 0, 2);
            this.buttonXGoto.Size = new System.Drawing.Size(85, 27);
            this.buttonXGoto.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.buttonXGoto.TabIndex = 7;
            this.buttonXGoto.Text = "Goto";
            this.buttonXGoto.Click += new System.EventHandler(this.buttonXGoto_Click);
            // 
            // buttonXClear
            // 
            this.buttonXClear.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonXClear.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.buttonXClear.Dock = System.Windows.Forms.DockStyle.Left;
            this.buttonXClear.Location = new System.Drawing.Point(593, 0);
            this.buttonXClear.Name = "buttonXClear";
            this.buttonXClear.Padding = new System.Windows.Forms.Padding(5, 2, 0, 2);
            this.buttonXClear.Size = new System.Drawing.Size(85, 27);
            this.buttonXClear.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.buttonXClear.TabIndex = 6;
            this.buttonXClear.Text = "Clear";
            this.buttonXClear.Click += new System.EventHandler(this.buttonXClear_Click);
            // 
            // panel3
            // 
            this.panel3.Controls.Add(this.comboBoxType);
            this.panel3.Dock = System.Windows.Forms.DockStyle.Left;
            this.panel3.Location = new System.Drawing.Point(441, 0);
            this.panel3.Name = "panel3";
            this.panel3.Padding = new System.Windows.Forms.Padding(1, 3, 1, 0);
            this.panel3.Size = new System.Drawing.Size(152, 27);
            this.panel3.TabIndex = 5;
            // 
            // comboBoxType
            // 
            this.comboBoxType.Dock = System.Windows.Forms.DockStyle.Fill;
            this.comboBoxType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxType.FormattingEnabled = true;
            this.comboBoxType.Location = new System.Drawing.Point(1, 3);
            this.comboBoxType.Name = "comboBoxType";
            this.comboBoxType.Size = new System.Drawing.Size(150, 21);
            this.comboBoxType.TabIndex = 0;
            // 
            // labelType
            // 
            this.labelType.Dock = System.Windows.Forms.DockStyle.Left;
            this.labelType.Location = new System.Drawing.Point(407, 0);
            this.labelType.Name = "labelType";
            this.labelType.Padding = new System.Windows.Forms.Padding(3, 0, 0, 0);
            this.labelType.Size = new System.Drawing.Size(34, 27);
            this.labelType.TabIndex = 4;
            this.labelType.Text = "Type";
            this.labelType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.comboBoxAttribute);
            this.panel2.Dock = System.Windows.Forms.DockStyle.Left;
            this.panel2.Location = new System.Drawing.Point(255, 0);
            this.panel2.Name = "panel2";
            this.panel2.Padding = new System.Windows.Forms.Padding(1, 3, 1, 0);
            this.panel2.Size = new System.Drawing.Size(152, 27);
            this.panel2.TabIndex = 3;
            // 
            // comboBoxAttribute
            // 
            this.comboBoxAttribute.Dock = System.Windows.Forms.DockStyle.Fill;
            this.comboBoxAttribute.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxAttribute.FormattingEnabled = true;
            this.comboBoxAttribute.Location = new System.Drawing.Point(1, 3);
            this.comboBoxAttribute.Name = "comboBoxAttribute";
            this.comboBoxAttribute.Size = new System.Drawing.Size(150, 21);
            this.comboBoxAttribute.TabIndex = 0;
            // 
            // labelAttribute
            // 
            this.labelAttribute.Dock = System.Windows.Forms.DockStyle.Left;
            this.labelAttribute.Location = new System.Drawing.Point(183, 0);
            this.labelAttribute.Name = "labelAttribute";
            this.labelAttribute.Padding = new System.Windows.Forms.Padding(3, 0, 0, 0);
            this.labelAttribute.Size = new System.Drawing.Size(72, 27);
            this.labelAttribute.TabIndex = 2;
            this.labelAttribute.Text = "Attribute";
            this.labelAttribute.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.textBoxItemFindWhat);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Left;
            this.panel1.Location = new System.Drawing.Point(86, 0);
            this.panel1.Name = "panel1";
            this.panel1.Padding = new System.Windows.Forms.Padding(1, 3, 1, 0);
            this.panel1.Size = new System.Drawing.Size(97, 27);
            this.panel1.TabIndex = 1;
            // 
            // textBoxItemFindWhat
            // 
            this.textBoxItemFindWhat.Dock = System.Windows.Forms.DockStyle.Fill;
            this.textBoxItemFindWhat.Location = new System.Drawing.Point(1, 3);
            this.textBoxItemFindWhat.Name = "textBoxItemFindWhat";
            this.textBoxItemFindWhat.Size = new System.Drawing.Size(95, 21);
            this.textBoxItemFindWhat.TabIndex = 0;
            // 
            // labelFind
            // 
            this.labelFind.Dock = System.Windows.Forms.DockStyle.Left;
            this.labelFind.Location = new System.Drawing.Point(0, 0);
            this.labelFind.Name = "labelFind";
            this.labelFind.Padding = new System.Windows.Forms.Padding(4, 0, 0, 0);
            this.labelFind.Size = new System.Drawing.Size(86, 27);
            this.labelFind.TabIndex = 0;
            this.labelFind.Text = "Find";
            this.labelFind.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // FindInTreeViewControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.dataGridViewX1);
            this.Controls.Add(this.panelEx1);
            this.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Name = "FindInTreeViewControl";
            this.Size = new System.Drawing.Size(1084, 255);
            ((System.ComponentModel.ISupportInitialize)(this.dataGridViewX1)).EndInit();
            this.panelEx1.ResumeLayout(false);
            this.panel3.ResumeLayout(false);
            this.panel2.ResumeLayout(false);
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private DevComponents.DotNetBar.Controls.DataGridViewX dataGridViewX1;
        private System.Windows.Forms.ContextMenuStrip contextMenuStrip1;
        private System.Windows.Forms.DataGridViewTextBoxColumn Id;
        private System.Windows.Forms.DataGridViewTextBoxColumn ObjectType;
        private System.Windows.Forms.DataGridViewImageColumn TypeImage;
        private System.Windows.Forms.DataGridViewTextBoxColumn ItemText;
        private System.Windows.Forms.DataGridViewTextBoxColumn ItemDescription;
        private System.Windows.Forms.DataGridViewTextBoxColumn TypeText;
        private System.Windows.Forms.DataGridViewTextBoxColumn ItemPath;
        private System.Windows.Forms.DataGridViewTextBoxColumn TreeNodeItem;
        private DevComponents.DotNetBar.PanelEx panelEx1;
        private System.Windows.Forms.Panel panel3;
        private System.Windows.Forms.ComboBox comboBoxType;
        private System.Windows.Forms.Label labelType;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.ComboBox comboBoxAttribute;
        private System.Windows.Forms.Label labelAttribute;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.TextBox textBoxItemFindWhat;
        private System.Windows.Forms.Label labelFind;
        private DevComponents.DotNetBar.ButtonX buttonXStart;
        private DevComponents.DotNetBar.ButtonX buttonXConnect;
        private DevComponents.DotNetBar.ButtonX buttonXGoto;
        private DevComponents.DotNetBar.ButtonX buttonXClear;
    }
}
