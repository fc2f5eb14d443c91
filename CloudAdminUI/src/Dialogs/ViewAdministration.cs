/*
 * A modal-style DevComponents dialog with a tree and five buttons for adding or removing views and
 * adding, editing or removing rules. InitializeComponent creates every control and lays it out at
 * fixed positions.
 */
using DevComponents.AdvTree;
using DevComponents.DotNetBar;

namespace CloudAdminUI.Dialogs
{
    public class ViewAdministration : Office2007Form
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="ViewAdministration"/> class.
        /// </summary>
        public ViewAdministration()
        {
            // Every control field stays null until this call creates it.
            InitializeComponent();
        }


        protected override void Dispose(bool disposing)
        {
            // InitializeComponent never assigns components, so this check skips it. base.Dispose
            // still disposes the child controls added to Controls.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }


        private System.ComponentModel.IContainer components;
        /// <summary>
        /// The tree joins node paths with ";" rather than the default separator.
        /// </summary>
        private AdvTree advTreeViews;
        private NodeConnector nodeConnector1;
        private ElementStyle elementStyle1;
        private ButtonX buttonXAddView;
        private ButtonX buttonXRemoveView;
        private ButtonX buttonXAddRule;
        private ButtonX buttonXEditRule;
        private ButtonX buttonXRemoveRule;
    

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.advTreeViews = new DevComponents.AdvTree.AdvTree();
            this.nodeConnector1 = new DevComponents.AdvTree.NodeConnector();
            this.elementStyle1 = new DevComponents.DotNetBar.ElementStyle();
            this.buttonXAddView = new DevComponents.DotNetBar.ButtonX();
            this.buttonXRemoveView = new DevComponents.DotNetBar.ButtonX();
            this.buttonXAddRule = new DevComponents.DotNetBar.ButtonX();
            this.buttonXEditRule = new DevComponents.DotNetBar.ButtonX();
            this.buttonXRemoveRule = new DevComponents.DotNetBar.ButtonX();
            ((System.ComponentModel.ISupportInitialize)(this.advTreeViews)).BeginInit();
            this.SuspendLayout();
            // 
            // advTreeViews
            // 
            this.advTreeViews.AccessibleRole = System.Windows.Forms.AccessibleRole.Outline;
            this.advTreeViews.AllowDrop = true;
            this.advTreeViews.BackColor = System.Drawing.SystemColors.Window;
            // 
            // 
            // 
            this.advTreeViews.BackgroundStyle.Class = "TreeBorderKey";
            this.advTreeViews.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.advTreeViews.LicenseKey = "YOUR-LICENSE-KEY";
            this.advTreeViews.Location = new System.Drawing.Point(12, 12);
            this.advTreeViews.Name = "advTreeViews";
            this.advTreeViews.NodesConnector = this.nodeConnector1;
            this.advTreeViews.NodeStyle = this.elementStyle1;
            this.advTreeViews.PathSeparator = ";";
            this.advTreeViews.Size = new System.Drawing.Size(641, 266);
            this.advTreeViews.Styles.Add(this.elementStyle1);
            this.advTreeViews.TabIndex = 0;
            this.advTreeViews.Text = "advTree1";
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
            // buttonXAddView
            // 
            this.buttonXAddView.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonXAddView.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.buttonXAddView.Location = new System.Drawing.Point(12, 284);
            this.buttonXAddView.Name = "buttonXAddView";
            this.buttonXAddView.Size = new System.Drawing.Size(75, 23);
            this.buttonXAddView.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.buttonXAddView.TabIndex = 1;
            this.buttonXAddView.Text = "Add View";
            // 
            // buttonXRemoveView
            // 
            this.buttonXRemoveView.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonXRemoveView.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.buttonXRemoveView.Location = new System.Drawing.Point(93, 284);
            this.buttonXRemoveView.Name = "buttonXRemoveView";
            this.buttonXRemoveView.Size = new System.Drawing.Size(75, 23);
            this.buttonXRemoveView.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.buttonXRemoveView.TabIndex = 2;
            this.buttonXRemoveView.Text = "Remove View";
            // 
            // buttonXAddRule
            // 
            this.buttonXAddRule.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonXAddRule.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.buttonXAddRule.Location = new System.Drawing.Point(174, 284);
            this.buttonXAddRule.Name = "buttonXAddRule";
            this.buttonXAddRule.Size = new System.Drawing.Size(75, 23);
            this.buttonXAddRule.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.buttonXAddRule.TabIndex = 3;
            this.buttonXAddRule.Text = "Add Rule";
            // 
            // buttonXEditRule
            // 
            this.buttonXEditRule.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonXEditRule.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.buttonXEditRule.Location = new System.Drawing.Point(255, 284);
            this.buttonXEditRule.Name = "buttonXEditRule";
            this.buttonXEditRule.Size = new System.Drawing.Size(75, 23);
            this.buttonXEditRule.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.buttonXEditRule.TabIndex = 4;
            this.buttonXEditRule.Text = "Edit Rule";
            // 
            // buttonXRemoveRule
            // 
            this.buttonXRemoveRule.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonXRemoveRule.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.buttonXRemoveRule.Location = new System.Drawing.Point(336, 284);
            this.buttonXRemoveRule.Name = "buttonXRemoveRule";
            this.buttonXRemoveRule.Size = new System.Drawing.Size(75, 23);
            this.buttonXRemoveRule.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.buttonXRemoveRule.TabIndex = 5;
            this.buttonXRemoveRule.Text = "Remove Rule";
            // 
            // ViewAdministration
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(666, 317);
            this.Controls.Add(this.buttonXRemoveRule);
            this.Controls.Add(this.buttonXEditRule);
            this.Controls.Add(this.buttonXAddRule);
            this.Controls.Add(this.buttonXRemoveView);
            this.Controls.Add(this.buttonXAddView);
            this.Controls.Add(this.advTreeViews);
            this.DoubleBuffered = true;
            this.HelpButton = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ViewAdministration";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "ViewAdministration";
            ((System.ComponentModel.ISupportInitialize)(this.advTreeViews)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion
    }
}
