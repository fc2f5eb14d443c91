using System;
using System.Drawing;
using System.Windows.Forms;

namespace prileno.vRDControls.Dialogs {
  public partial class FolderDialog : System.Windows.Forms.Form {
        private Button m_bCancel;
    private Button m_bOK;
    private System.ComponentModel.IContainer components;
    private prileno.vRDCommonLib.Controls.FolderPropertiesControl m_folderPropertiesControl = null;
    private Button buttonNext;
    private Button buttonPrevious;
    private CheckBox checkBoxSaveWithoutConfirm;
        private Panel panel1;

    /// <summary>
    /// Clean up any resources being used.
    /// </summary>
    protected override void Dispose(bool disposing) {
      if (disposing) {
        if (components != null) {
          components.Dispose();
        }
      }
      base.Dispose(disposing);
    }

    #region Windows Form Designer generated code
    /// <summary>
    /// Required method for Designer support - do not modify
    /// the contents of this method with the code editor.
    /// </summary>
    private void InitializeComponent() {
            this.panel1 = new System.Windows.Forms.Panel();
            this.m_bCancel = new System.Windows.Forms.Button();
            this.m_bOK = new System.Windows.Forms.Button();
            this.buttonPrevious = new System.Windows.Forms.Button();
            this.buttonNext = new System.Windows.Forms.Button();
            this.checkBoxSaveWithoutConfirm = new System.Windows.Forms.CheckBox();
            this.m_folderPropertiesControl = new prileno.vRDCommonLib.Controls.FolderPropertiesControl();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.m_bCancel);
            this.panel1.Controls.Add(this.m_bOK);
            this.panel1.Controls.Add(this.buttonPrevious);
            this.panel1.Controls.Add(this.buttonNext);
            this.panel1.Controls.Add(this.checkBoxSaveWithoutConfirm);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panel1.Location = new System.Drawing.Point(0, 356);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(679, 32);
            this.panel1.TabIndex = 0;
            // 
            // m_bCancel
            // 
            this.m_bCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.m_bCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.m_bCancel.Location = new System.Drawing.Point(597, 1);
            this.m_bCancel.Name = "m_bCancel";
            this.m_bCancel.Size = new System.Drawing.Size(75, 23);
            this.m_bCancel.TabIndex = 2;
            this.m_bCancel.Text = "Cancel";
            // 
            // m_bOK
            // 
            this.m_bOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.m_bOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.m_bOK.Location = new System.Drawing.Point(516, 1);
            this.m_bOK.Name = "m_bOK";
            this.m_bOK.Size = new System.Drawing.Size(75, 23);
            this.m_bOK.TabIndex = 1;
            this.m_bOK.Text = "OK";
            this.m_bOK.Click += new System.EventHandler(this.m_bOK_Click);
            // 
            // buttonPrevious
            // 
            this.buttonPrevious.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.buttonPrevious.Location = new System.Drawing.Point(8, 1);
            this.buttonPrevious.Name = "buttonPrevious";
            this.buttonPrevious.Size = new System.Drawing.Size(50, 23);
            this.buttonPrevious.TabIndex = 3;
            this.buttonPrevious.Text = "<<";
            this.buttonPrevious.UseVisualStyleBackColor = true;
            // 
            // buttonNext
            // 
            this.buttonNext.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.buttonNext.Location = new System.Drawing.Point(64, 1);
            this.buttonNext.Name = "buttonNext";
            this.buttonNext.Size = new System.Drawing.Size(50, 23);
            this.buttonNext.TabIndex = 4;
            this.buttonNext.Text = ">>";
            this.buttonNext.UseVisualStyleBackColor = true;
            // 
            // checkBoxSaveWithoutConfirm
            // 
            this.checkBoxSaveWithoutConfirm.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.checkBoxSaveWithoutConfirm.AutoSize = true;
            this.checkBoxSaveWithoutConfirm.Location = new System.Drawing.Point(120, 0);
            this.checkBoxSaveWithoutConfirm.Name = "checkBoxSaveWithoutConfirm";
            this.checkBoxSaveWithoutConfirm.Size = new System.Drawing.Size(148, 17);
            this.checkBoxSaveWithoutConfirm.TabIndex = 5;
            this.checkBoxSaveWithoutConfirm.Text = "Save without confirmation";
            this.checkBoxSaveWithoutConfirm.UseVisualStyleBackColor = true;
            this.checkBoxSaveWithoutConfirm.Visible = false;
            // 
            // m_folderPropertiesControl
            // 
            this.m_folderPropertiesControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_folderPropertiesControl.Location = new System.Drawing.Point(0, 0);
            this.m_folderPropertiesControl.Name = "m_folderPropertiesControl";
            this.m_folderPropertiesControl.New_Credential = null;
            this.m_folderPropertiesControl.Padding = new System.Windows.Forms.Padding(8);
            this.m_folderPropertiesControl.Size = new System.Drawing.Size(679, 433);
            this.m_folderPropertiesControl.TabIndex = 0;
            // 
            // FolderDialog
            // 
            this.AcceptButton = this.m_bOK;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.m_bCancel;
            this.ClientSize = new System.Drawing.Size(679, 456);
            this.Controls.Add(this.m_folderPropertiesControl);
            this.Controls.Add(this.panel1);
            this.HelpButton = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FolderDialog";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable;
            this.Text = "FolderDialog";
            this.ResumeLayout(false);
            this.PerformLayout();
        }

    #endregion
  }
}
