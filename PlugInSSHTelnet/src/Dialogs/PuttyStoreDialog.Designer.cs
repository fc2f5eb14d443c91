using System;
using System.Collections.Generic;
using System.Windows.Forms;
using PlugInSSHTelnet.DataObjects;

namespace PlugInSSHTelnet.Dialogs
{
    public partial class PuttyStoreDialog
    {
      
        /// <summary> 
        /// Erforderliche Designervariable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary> 
        /// Verwendete Ressourcen bereinigen.
        /// </summary>
        /// <param name="disposing">True, wenn verwaltete Ressourcen gelöscht werden sollen; andernfalls False.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Vom Windows Form Designer generierter Code

        /// <summary> 
        /// Erforderliche Methode für die Designerunterstützung - 
        /// der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
        /// </summary>
        private void InitializeComponent()
        {
            this.buttonClose = new System.Windows.Forms.Button();
            this.labelInfo = new System.Windows.Forms.Label();
            this.radioButtonRegistry = new System.Windows.Forms.RadioButton();
            this.radioButtonDataStore = new System.Windows.Forms.RadioButton();
            this.buttonSelectAll = new System.Windows.Forms.Button();
            this.buttonSelectNone = new System.Windows.Forms.Button();
            this.buttonRemove = new System.Windows.Forms.Button();
            this.buttonCopyTo = new System.Windows.Forms.Button();
            this.listView1 = new System.Windows.Forms.ListView();
            this.columnHeaderName = new System.Windows.Forms.ColumnHeader();
            this.SuspendLayout();
            // 
            // buttonClose
            // 
            this.buttonClose.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.buttonClose.Location = new System.Drawing.Point(541, 348);
            this.buttonClose.Name = "buttonClose";
            this.buttonClose.Size = new System.Drawing.Size(100, 23);
            this.buttonClose.TabIndex = 0;
            this.buttonClose.Text = "Close";
            this.buttonClose.UseVisualStyleBackColor = true;
            this.buttonClose.Click += new System.EventHandler(this.buttonClose_Click);
            // 
            // labelInfo
            // 
            this.labelInfo.Dock = System.Windows.Forms.DockStyle.Top;
            this.labelInfo.Location = new System.Drawing.Point(0, 0);
            this.labelInfo.Margin = new System.Windows.Forms.Padding(8, 12, 8, 8);
            this.labelInfo.Name = "labelInfo";
            this.labelInfo.Padding = new System.Windows.Forms.Padding(8, 12, 8, 8);
            this.labelInfo.Size = new System.Drawing.Size(653, 52);
            this.labelInfo.TabIndex = 1;
            this.labelInfo.Text = "Info...";
            // 
            // radioButtonRegistry
            // 
            this.radioButtonRegistry.AutoSize = true;
            this.radioButtonRegistry.Checked = true;
            this.radioButtonRegistry.Location = new System.Drawing.Point(12, 63);
            this.radioButtonRegistry.Name = "radioButtonRegistry";
            this.radioButtonRegistry.Size = new System.Drawing.Size(114, 17);
            this.radioButtonRegistry.TabIndex = 2;
            this.radioButtonRegistry.TabStop = true;
            this.radioButtonRegistry.Text = "Sessions in registry";
            this.radioButtonRegistry.UseVisualStyleBackColor = true;
            this.radioButtonRegistry.CheckedChanged += new System.EventHandler(this.radioButtonRegistry_CheckedChanged);
            // 
            // radioButtonDataStore
            // 
            this.radioButtonDataStore.AutoSize = true;
            this.radioButtonDataStore.Location = new System.Drawing.Point(224, 63);
            this.radioButtonDataStore.Name = "radioButtonDataStore";
            this.radioButtonDataStore.Size = new System.Drawing.Size(125, 17);
            this.radioButtonDataStore.TabIndex = 3;
            this.radioButtonDataStore.Text = "Sessions in datastore";
            this.radioButtonDataStore.UseVisualStyleBackColor = true;
            this.radioButtonDataStore.CheckedChanged += new System.EventHandler(this.radioButtonDataStore_CheckedChanged);
            // 
            // buttonSelectAll
            // 
            this.buttonSelectAll.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.buttonSelectAll.Location = new System.Drawing.Point(12, 348);
            this.buttonSelectAll.Name = "buttonSelectAll";
            this.buttonSelectAll.Size = new System.Drawing.Size(100, 23);
            this.buttonSelectAll.TabIndex = 5;
            this.buttonSelectAll.Text = "Select all";
            this.buttonSelectAll.UseVisualStyleBackColor = true;
            this.buttonSelectAll.Click += new System.EventHandler(this.buttonSelectAll_Click);
            // 
            // buttonSelectNone
            // 
            this.buttonSelectNone.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.buttonSelectNone.Location = new System.Drawing.Point(118, 348);
            this.buttonSelectNone.Name = "buttonSelectNone";
            this.buttonSelectNone.Size = new System.Drawing.Size(100, 23);
            this.buttonSelectNone.TabIndex = 6;
            this.buttonSelectNone.Text = "Select none";
            this.buttonSelectNone.UseVisualStyleBackColor = true;
            this.buttonSelectNone.Click += new System.EventHandler(this.buttonSelectNone_Click);
            // 
            // buttonRemove
            // 
            this.buttonRemove.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.buttonRemove.Location = new System.Drawing.Point(224, 348);
            this.buttonRemove.Name = "buttonRemove";
            this.buttonRemove.Size = new System.Drawing.Size(100, 23);
            this.buttonRemove.TabIndex = 7;
            this.buttonRemove.Text = "Remove";
            this.buttonRemove.UseVisualStyleBackColor = true;
            this.buttonRemove.Click += new System.EventHandler(this.buttonRemove_Click);
            // 
            // buttonCopyTo
            // 
            this.buttonCopyTo.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.buttonCopyTo.Location = new System.Drawing.Point(330, 348);
            this.buttonCopyTo.Name = "buttonCopyTo";
            this.buttonCopyTo.Size = new System.Drawing.Size(125, 23);
            this.buttonCopyTo.TabIndex = 8;
            this.buttonCopyTo.Text = "Copy to";
            this.buttonCopyTo.UseVisualStyleBackColor = true;
            this.buttonCopyTo.Click += new System.EventHandler(this.buttonCopyTo_Click);
            // 
            // listView1
            // 
            this.listView1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.listView1.CheckBoxes = true;
            this.listView1.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeaderName});
            this.listView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None;
            this.listView1.HideSelection = false;
            this.listView1.Location = new System.Drawing.Point(12, 86);
            this.listView1.Name = "listView1";
            this.listView1.Size = new System.Drawing.Size(629, 247);
            this.listView1.TabIndex = 9;
            this.listView1.UseCompatibleStateImageBehavior = false;
            this.listView1.View = System.Windows.Forms.View.Details;
            // 
            // columnHeaderName
            // 
            this.columnHeaderName.Text = "Name";
            this.columnHeaderName.Width = 400;
            // 
            // PuttyStoreDialog
            // 
            this.AcceptButton = this.buttonClose;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.buttonClose;
            this.ClientSize = new System.Drawing.Size(653, 381);
            this.Controls.Add(this.listView1);
            this.Controls.Add(this.buttonCopyTo);
            this.Controls.Add(this.buttonRemove);
            this.Controls.Add(this.buttonSelectNone);
            this.Controls.Add(this.buttonSelectAll);
            this.Controls.Add(this.radioButtonDataStore);
            this.Controls.Add(this.radioButtonRegistry);
            this.Controls.Add(this.labelInfo);
            this.Controls.Add(this.buttonClose);
            this.DoubleBuffered = true;
            this.HelpButton = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "PuttyStoreDialog";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "PuttyStoreDialog";
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private Button buttonClose;
        private Label labelInfo;
        private RadioButton radioButtonRegistry;
        private RadioButton radioButtonDataStore;
        private Button buttonSelectAll;
        private Button buttonSelectNone;
        private Button buttonRemove;
        private Button buttonCopyTo;
        private ListView listView1;
        private ColumnHeader columnHeaderName;
    }
}
