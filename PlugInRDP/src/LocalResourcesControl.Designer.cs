namespace PlugInRDP.Controls {
    partial class LocalResourcesControl {
        /// <summary> 
        /// Die erforderliche Designervariable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary> 
        /// Verwendete Ressourcen bereinigen.
        /// </summary>
        /// <param name="disposing">True, wenn verwaltete Ressourcen gelöscht werden sollen; andernfalls False.</param>
        protected override void Dispose( bool disposing ) {
            if ( disposing && ( components != null ) ) {
                components.Dispose( );
            }
            base.Dispose( disposing );
        }

        #region Vom Komponenten-Designer generierter Code

        /// <summary> 
        /// Erforderliche Methode für die Designerunterstützung.
        /// Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
        /// </summary>
        private void InitializeComponent( ) {
            this.nodeConnector1 = new DevComponents.AdvTree.NodeConnector( );
            this.elementStyle1 = new DevComponents.DotNetBar.ElementStyle( );
            this.tvResources = new DevComponents.AdvTree.AdvTree( );
            this.SuspendLayout( );
            // 
            // tvResources
            // 
            this.tvResources.AccessibleRole = System.Windows.Forms.AccessibleRole.Outline;
            this.tvResources.AllowDrop = true;
            this.tvResources.BackColor = System.Drawing.SystemColors.Window;
            // 
            // 
            // 
            this.tvResources.BackgroundStyle.Class = "TreeBorderKey";
            this.tvResources.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.tvResources.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tvResources.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F";
            this.tvResources.Location = new System.Drawing.Point( 1, 1 );
            this.tvResources.MultiSelect = true;
            this.tvResources.Name = "advTree1";
            this.tvResources.NodesConnector = this.nodeConnector1;
            this.tvResources.NodeStyle = this.elementStyle1;
            this.tvResources.PathSeparator = ";";
            this.tvResources.Size = new System.Drawing.Size( 198, 443 );
            this.tvResources.Styles.Add( this.elementStyle1 );
            this.tvResources.TabIndex = 2;
            this.tvResources.Text = "advTree1";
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
            // LocalResourcesControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF( 6F, 13F );
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add( this.tvResources );
            this.Name = "LocalResourcesControl";
            this.Size = new System.Drawing.Size( 366, 208 );
            this.ResumeLayout( false );

        }

        #endregion
        private DevComponents.AdvTree.AdvTree tvResources;
        private DevComponents.AdvTree.NodeConnector nodeConnector1;
        private DevComponents.DotNetBar.ElementStyle elementStyle1;
      }
}
