/*
 * Keeps the excluded OU paths as OUContainer objects in m_OUs, which is the only source of the
 * grid's rows. OUList converts between that list and a "||"-joined string: the setter splits the
 * string into rows, and the getter joins the rows again. Add gets a path from
 * DialogSelectActiveDirectoryOU, Remove drops the selected row, and every change ends with
 * ShowDataGrid rebinding the grid. The enabled state of Remove follows the grid selection through
 * SelectionChanged.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using CloudAdminResources;
using CloudAdminCommon.Dialogs.BrowseAD;
using CommonHelper;
using CloudAdminCommon.Helper;
using DevComponents.DotNetBar;
using DevComponents.DotNetBar.Controls;
using CloudAdminCommon.Dialogs;

namespace PlugInSync.Dialogs
{
    /// <summary>
    /// Edits the list of excluded OUs. The caller sets OUList before showing the dialog and reads
    /// it back after OK.
    /// </summary>
    public class SynchADExcludesDialog : Office2007Form    
    {
        /// <summary>
        /// Rows are added only by the OUList setter and Add, and removed only by Remove.
        /// </summary>
        List<OUContainer> m_OUs = new List<OUContainer>();
        /// <summary>
        /// Only the getter and setter write this field, and nothing else reads it. The getter
        /// rebuilds it on every call.
        /// </summary>
        string m_OUList;

        private IContainer components = null;
        private DataGridViewX dataGridViewX1;
        private Button buttonCancel;
        private Button buttonOK;
        private Button buttonAdd;
        private Button buttonRemove;
        private DataGridViewLabelXColumn ColumnOU;

        public string OUList
        {
            // The string is rebuilt from the rows on every read. For example, entries "A" and "B"
            // give "A||B", and no entries give an empty string.
            get
            {
                m_OUList = String.Empty;
                foreach (OUContainer o in m_OUs)
                {
                    if (!String.IsNullOrEmpty(m_OUList))
                        m_OUList += "||";
                    m_OUList += o.Name;
                }
                return m_OUList;
            }
            set
            {
                // The value must not be null, because Split is called on it. Empty entries are
                // dropped, so "A||||B" yields two rows.
                m_OUList = value;
                // Parsed entries are appended to the rows m_OUs already holds. Nothing is cleared
                // first, so each assignment adds to the existing list.
                foreach (string l in m_OUList.Split(new string[] { "||" }, StringSplitOptions.RemoveEmptyEntries))
                {                  
                    m_OUs.Add(new OUContainer(l));
                }
                ShowDataGrid();
                ShowDataGrid();
            }
        }

        public SynchADExcludesDialog()
        {
            InitializeComponent();
            dataGridViewX1.SelectionChanged += new EventHandler(dataGridViewX1_SelectionChanged);
            // This runs once with nulls so that Remove starts disabled before any row is selected.
            // The handler ignores its arguments.
            dataGridViewX1_SelectionChanged(null, null);
            //Load language resources
            buttonAdd.Text = Resources.ButtonAdd;
            buttonRemove.Text = Resources.ButtonRemove;
            buttonOK.Text = Resources.ButtonOK;
            buttonCancel.Text = Resources.ButtonCancel;
            // The title comes from this plug-in's own resources, while the button captions come
            // from the shared CloudAdminResources set. Both replace the captions set in
            // InitializeComponent.
            Text = PlugInSync.Properties.Resources.SyncExcludeOU_Title;
        }

        private void dataGridViewX1_SelectionChanged(object sender, EventArgs e)
        {
            // With full-row selection and MultiSelect off, the count is 0 or 1.
            if ((dataGridViewX1.SelectedRows == null) || (dataGridViewX1.SelectedRows.Count < 1))
                buttonRemove.Enabled = false;
            else
                buttonRemove.Enabled = true;
        }

        private void buttonAdd_Click(object sender, EventArgs e)
        {
            DialogSelectActiveDirectoryOU dlg = new DialogSelectActiveDirectoryOU();
            // A cancelled picker or an empty path adds nothing. No duplicate check is made, so the
            // same path can appear twice and is then joined twice by the getter.
            if ((dlg.ShowDialog() == DialogResult.OK) && (!String.IsNullOrEmpty(dlg.SelectedDirectoryPath)))
            {
                m_OUs.Add(new OUContainer(dlg.SelectedDirectoryPath));
                ShowDataGrid();
            }
        }

        private void buttonRemove_Click(object sender, EventArgs e)
        {
            // Remove is enabled only while a row is selected, and MultiSelect is off, so index 0
            // is the single selected row. Its bound item is the same instance held in m_OUs, so
            // Remove matches by reference.
            m_OUs.Remove((OUContainer)dataGridViewX1.SelectedRows[0].DataBoundItem);
            ShowDataGrid();
        }

        private void ShowDataGrid()
        {
            // Clearing first forces a rebind. Assigning the same list again would be ignored, and
            // a List<T> raises no change notifications.
            dataGridViewX1.DataSource = null;
            dataGridViewX1.DataSource = m_OUs;
            // Columns[0] is ColumnOU, which is bound to Name. Setting Fill after the rebind keeps
            // it stretched across the grid.
            dataGridViewX1.Columns[0].AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            dataGridViewX1.Refresh();
        }

        private void buttonOK_Click(object sender, EventArgs e)
        {
            // The dialog result OK comes from the button's DialogResult setting.
            Close();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
                components.Dispose();
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds a read-only, single-select grid with one column, OK and Cancel at the bottom
        /// right, and Add and Remove at the bottom left. The OK, Add and Remove clicks are wired
        /// here.
        /// </summary>
        private void InitializeComponent()
        {
            DataGridViewCellStyle cellStyle = new DataGridViewCellStyle();
            dataGridViewX1 = new DataGridViewX();
            buttonCancel = new Button();
            buttonOK = new Button();
            buttonAdd = new Button();
            buttonRemove = new Button();
            ColumnOU = new DataGridViewLabelXColumn();
            ((ISupportInitialize)dataGridViewX1).BeginInit();
            SuspendLayout();
            // 
            // dataGridViewX1
            // 
            dataGridViewX1.AllowUserToAddRows = false;
            dataGridViewX1.AllowUserToDeleteRows = false;
            dataGridViewX1.AllowUserToResizeColumns = false;
            dataGridViewX1.AllowUserToResizeRows = false;
            dataGridViewX1.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            dataGridViewX1.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            dataGridViewX1.Columns.AddRange(new DataGridViewColumn[] { ColumnOU });
            cellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
            cellStyle.BackColor = SystemColors.Window;
            cellStyle.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            cellStyle.ForeColor = SystemColors.ControlText;
            cellStyle.SelectionBackColor = SystemColors.Highlight;
            cellStyle.SelectionForeColor = SystemColors.ControlText;
            cellStyle.WrapMode = DataGridViewTriState.False;
            dataGridViewX1.DefaultCellStyle = cellStyle;
            dataGridViewX1.GridColor = Color.FromArgb(170, 170, 170);
            dataGridViewX1.HighlightSelectedColumnHeaders = false;
            dataGridViewX1.Location = new Point(12, 12);
            dataGridViewX1.MultiSelect = false;
            dataGridViewX1.Name = "dataGridViewX1";
            dataGridViewX1.ReadOnly = true;
            dataGridViewX1.RowHeadersWidth = 25;
            dataGridViewX1.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing;
            dataGridViewX1.SelectAllSignVisible = false;
            dataGridViewX1.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            dataGridViewX1.ShowCellErrors = false;
            dataGridViewX1.ShowCellToolTips = false;
            dataGridViewX1.ShowEditingIcon = false;
            dataGridViewX1.ShowRowErrors = false;
            dataGridViewX1.Size = new Size(466, 181);
            dataGridViewX1.TabIndex = 0;
            // 
            // buttonCancel
            // 
            buttonCancel.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            buttonCancel.DialogResult = DialogResult.Cancel;
            buttonCancel.Location = new Point(403, 199);
            buttonCancel.Name = "buttonCancel";
            buttonCancel.Size = new Size(75, 23);
            buttonCancel.TabIndex = 1;
            buttonCancel.Text = "Cancel";
            buttonCancel.UseVisualStyleBackColor = true;
            // 
            // buttonOK
            // 
            buttonOK.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            buttonOK.DialogResult = DialogResult.OK;
            buttonOK.Location = new Point(322, 199);
            buttonOK.Name = "buttonOK";
            buttonOK.Size = new Size(75, 23);
            buttonOK.TabIndex = 2;
            buttonOK.Text = "OK";
            buttonOK.UseVisualStyleBackColor = true;
            buttonOK.Click += new EventHandler(buttonOK_Click);
            // 
            // buttonAdd
            // 
            buttonAdd.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            buttonAdd.Location = new Point(12, 199);
            buttonAdd.Name = "buttonAdd";
            buttonAdd.Size = new Size(75, 23);
            buttonAdd.TabIndex = 3;
            buttonAdd.Text = "Add";
            buttonAdd.UseVisualStyleBackColor = true;
            buttonAdd.Click += new EventHandler(buttonAdd_Click);
            // 
            // buttonRemove
            // 
            buttonRemove.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            buttonRemove.Location = new Point(93, 199);
            buttonRemove.Name = "buttonRemove";
            buttonRemove.Size = new Size(75, 23);
            buttonRemove.TabIndex = 4;
            buttonRemove.Text = "Remove";
            buttonRemove.UseVisualStyleBackColor = true;
            buttonRemove.Click += new EventHandler(buttonRemove_Click);
            // 
            // ColumnOU
            // 
            ColumnOU.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            ColumnOU.DataPropertyName = "Name";
            ColumnOU.HeaderText = "OU";
            ColumnOU.Name = "ColumnOU";
            ColumnOU.ReadOnly = true;
            ColumnOU.Resizable = DataGridViewTriState.True;
            ColumnOU.SortMode = DataGridViewColumnSortMode.Automatic;
            ColumnOU.TextLineAlignment = StringAlignment.Near;
            // 
            // SynchADExcludesDialog
            // 
            AcceptButton = buttonOK;
            AutoScaleDimensions = new SizeF(6F, 13F);
            AutoScaleMode = AutoScaleMode.Font;
            CancelButton = buttonCancel;
            ClientSize = new Size(490, 228);
            Controls.Add(buttonRemove);
            Controls.Add(buttonAdd);
            Controls.Add(buttonOK);
            Controls.Add(buttonCancel);
            Controls.Add(dataGridViewX1);
            HelpButton = true;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "SynchADExcludesDialog";
            ShowIcon = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
            Text = "OU Excludes";
            ((ISupportInitialize)dataGridViewX1).EndInit();
            ResumeLayout(false);
        }
    }

    /// <summary>
    /// Wraps the path in a Name property so the grid column can bind to it. The grid binds
    /// properties, not fields or plain strings.
    /// </summary>
    public class OUContainer
    {
        string m_Name;
        public OUContainer(string name)
        {
            // The path is stored unchanged.
            Name = name;
        }

        public string Name 
        {
            get { return m_Name; }
            set { m_Name = value; }
        }
    }
}
