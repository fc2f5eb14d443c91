namespace prileno.vCCCommonLib.Dialogs {
	partial class DialogSplashEval {
		/// <summary>
		/// Erforderliche Designervariable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		/// <summary>
		/// Verwendete Ressourcen bereinigen.
		/// </summary>
		/// <param name="disposing">True, wenn verwaltete Ressourcen gelöscht werden sollen; andernfalls False.</param>
		protected override void Dispose(bool disposing) {
			if (disposing && (components != null)) {
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Vom Komponenten-Designer generierter Code

		/// <summary>
		/// Erforderliche Methode für die Designerunterstützung.
		/// Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
		/// </summary>
		private void InitializeComponent() {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DialogSplashEval));
            this.pictureBoxHeader = new System.Windows.Forms.PictureBox();
            this.openFileDialog1 = new System.Windows.Forms.OpenFileDialog();
            this.buttonOK = new System.Windows.Forms.Button();
            this.buttonCancel = new System.Windows.Forms.Button();
            this.buttonXBuy = new DevComponents.DotNetBar.ButtonX();
            this.buttonXImportLicense = new DevComponents.DotNetBar.ButtonX();
            this.buttonXRegisterFreeware = new DevComponents.DotNetBar.ButtonX();
            this.buttonXContinue = new DevComponents.DotNetBar.ButtonX();
            this.panelExMoreInfo = new DevComponents.DotNetBar.PanelEx();
            this.labelXEvalOver = new DevComponents.DotNetBar.LabelX();
            this.labelXInfoText = new DevComponents.DotNetBar.LabelX();
            this.labelXLeftTime = new DevComponents.DotNetBar.LabelX();
            this.pictureBox1 = new System.Windows.Forms.PictureBox();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxHeader)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
            this.SuspendLayout();
            // 
            // pictureBoxHeader
            // 
            resources.ApplyResources(this.pictureBoxHeader, "pictureBoxHeader");
            this.pictureBoxHeader.Name = "pictureBoxHeader";
            this.pictureBoxHeader.TabStop = false;
            // 
            // openFileDialog1
            // 
            this.openFileDialog1.FileName = "openFileDialog1";
            // 
            // buttonOK
            // 
            this.buttonOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            resources.ApplyResources(this.buttonOK, "buttonOK");
            this.buttonOK.Name = "buttonOK";
            this.buttonOK.TabStop = false;
            this.buttonOK.UseVisualStyleBackColor = true;
            // 
            // buttonCancel
            // 
            this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            resources.ApplyResources(this.buttonCancel, "buttonCancel");
            this.buttonCancel.Name = "buttonCancel";
            this.buttonCancel.TabStop = false;
            this.buttonCancel.UseVisualStyleBackColor = true;
            // 
            // buttonXBuy
            // 
            this.buttonXBuy.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonXBuy.CustomColorName = "BlueButton";
            resources.ApplyResources(this.buttonXBuy, "buttonXBuy");
            this.buttonXBuy.Name = "buttonXBuy";
            this.buttonXBuy.Click += new System.EventHandler(this.buttonXBuy_Click);
            // 
            // buttonXImportLicense
            // 
            this.buttonXImportLicense.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonXImportLicense.CustomColorName = "BlueButton";
            resources.ApplyResources(this.buttonXImportLicense, "buttonXImportLicense");
            this.buttonXImportLicense.Name = "buttonXImportLicense";
            this.buttonXImportLicense.Click += new System.EventHandler(this.buttonXImportLicense_Click);
            // 
            // buttonXRegisterFreeware
            // 
            this.buttonXRegisterFreeware.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonXRegisterFreeware.CustomColorName = "BlueButton";
            resources.ApplyResources(this.buttonXRegisterFreeware, "buttonXRegisterFreeware");
            this.buttonXRegisterFreeware.Name = "buttonXRegisterFreeware";
            this.buttonXRegisterFreeware.Click += new System.EventHandler(this.buttonXRegisterFreeware_Click);
            // 
            // buttonXContinue
            // 
            this.buttonXContinue.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonXContinue.CustomColorName = "GreenButton";
            resources.ApplyResources(this.buttonXContinue, "buttonXContinue");
            this.buttonXContinue.Name = "buttonXContinue";
            this.buttonXContinue.Click += new System.EventHandler(this.buttonXContinue_Click);
            // 
            // panelExMoreInfo
            // 
            this.panelExMoreInfo.CanvasColor = System.Drawing.SystemColors.Control;
            this.panelExMoreInfo.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.panelExMoreInfo.Cursor = System.Windows.Forms.Cursors.Hand;
            resources.ApplyResources(this.panelExMoreInfo, "panelExMoreInfo");
            this.panelExMoreInfo.MarkupUsesStyleAlignment = true;
            this.panelExMoreInfo.Name = "panelExMoreInfo";
            this.panelExMoreInfo.Style.Alignment = System.Drawing.StringAlignment.Center;
            this.panelExMoreInfo.Style.BackColor1.Color = System.Drawing.Color.Gray;
            this.panelExMoreInfo.Style.BackColor2.Color = System.Drawing.Color.FromArgb(((int)(((byte)(103)))), ((int)(((byte)(109)))), ((int)(((byte)(114)))));
            this.panelExMoreInfo.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine;
            this.panelExMoreInfo.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder;
            this.panelExMoreInfo.Style.ForeColor.Color = System.Drawing.Color.WhiteSmoke;
            this.panelExMoreInfo.Style.GradientAngle = 90;
            this.panelExMoreInfo.Click += new System.EventHandler(this.panelExMoreInfo_Click);
            // 
            // labelXEvalOver
            // 
            this.labelXEvalOver.BackgroundStyle.Class = "";
            this.labelXEvalOver.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            resources.ApplyResources(this.labelXEvalOver, "labelXEvalOver");
            this.labelXEvalOver.ForeColor = System.Drawing.Color.Crimson;
            this.labelXEvalOver.Name = "labelXEvalOver";
            // 
            // labelXInfoText
            // 
            this.labelXInfoText.BackgroundStyle.Class = "";
            this.labelXInfoText.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            resources.ApplyResources(this.labelXInfoText, "labelXInfoText");
            this.labelXInfoText.ForeColor = System.Drawing.SystemColors.ControlDark;
            this.labelXInfoText.Name = "labelXInfoText";
            this.labelXInfoText.TextLineAlignment = System.Drawing.StringAlignment.Near;
            this.labelXInfoText.WordWrap = true;
            // 
            // labelXLeftTime
            // 
            this.labelXLeftTime.BackgroundStyle.Class = "";
            this.labelXLeftTime.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            resources.ApplyResources(this.labelXLeftTime, "labelXLeftTime");
            this.labelXLeftTime.Name = "labelXLeftTime";
            // 
            // pictureBox1
            // 
            resources.ApplyResources(this.pictureBox1, "pictureBox1");
            this.pictureBox1.Name = "pictureBox1";
            this.pictureBox1.TabStop = false;
            // 
            // DialogSplashEval
            // 
            this.AcceptButton = this.buttonOK;
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None;
            this.BackColor = System.Drawing.Color.White;
            this.CancelButton = this.buttonCancel;
            resources.ApplyResources(this, "$this");
            this.Controls.Add(this.pictureBox1);
            this.Controls.Add(this.labelXLeftTime);
            this.Controls.Add(this.labelXInfoText);
            this.Controls.Add(this.labelXEvalOver);
            this.Controls.Add(this.panelExMoreInfo);
            this.Controls.Add(this.buttonXContinue);
            this.Controls.Add(this.buttonXRegisterFreeware);
            this.Controls.Add(this.buttonXImportLicense);
            this.Controls.Add(this.buttonXBuy);
            this.Controls.Add(this.pictureBoxHeader);
            this.Controls.Add(this.buttonOK);
            this.Controls.Add(this.buttonCancel);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "DialogSplashEval";
            this.ShowIcon = false;
            this.TitleText = "Info";
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxHeader)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
            this.ResumeLayout(false);

		}

		#endregion

        private System.Windows.Forms.PictureBox pictureBoxHeader;
        private System.Windows.Forms.OpenFileDialog openFileDialog1;
        private System.Windows.Forms.Button buttonOK;
        private System.Windows.Forms.Button buttonCancel;
		public DevComponents.DotNetBar.ButtonX buttonXBuy;
		public DevComponents.DotNetBar.ButtonX buttonXImportLicense;
		public DevComponents.DotNetBar.ButtonX buttonXRegisterFreeware;
		public DevComponents.DotNetBar.ButtonX buttonXContinue;
		public DevComponents.DotNetBar.PanelEx panelExMoreInfo;
		private DevComponents.DotNetBar.LabelX labelXEvalOver;
		private DevComponents.DotNetBar.LabelX labelXInfoText;
		private DevComponents.DotNetBar.LabelX labelXLeftTime;
        private System.Windows.Forms.PictureBox pictureBox1;

	}
}
