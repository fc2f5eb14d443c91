/*
 * Shows the saved window sizes in a two-column grid, or the defaults when none are stored. The
 * user can edit them or reset them to the defaults, and the valid rows are written back to the
 * preferences only when OK is pressed.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using prileno.vCCAPI.Resources;
using prileno.vCCCommonLib.Database;
using prileno.vCCCommonLib.Factory.Preferences;
using prileno.vRDCommonLib.Helper;
using prileno.vRDCommonLib.Properties;

namespace prileno.vRDCommonLib.Dialogs
{
    /// <summary>
    /// Edits the window sizes the resolution lists offer; they are kept in the preferences.
    /// </summary>
    public class CustomizeSizes : Form
    {
        private DataGridView gridSizes;
        private bool m_Saved;

        public CustomizeSizes()
        {
            InitializeComponent();
            List<SizeComboItem> sizes = (List<SizeComboItem>)GetPreferences.GetValueAsObject(PreferencesTypes.ClientWindowSizes, typeof(List<SizeComboItem>), false);
            // A null result means nothing is stored yet, so the defaults fill the grid.
            ShowSizes(sizes ?? SizeComboItem.DefaultSizes());
        }

        private void InitializeComponent()
        {
            this.gridSizes = new DataGridView { Dock = DockStyle.Fill, AllowUserToAddRows = true };
            this.gridSizes.Columns.Add("ResX", Resources.ConnectionGeneralProperties_CustomSizes_ResX_Text);
            this.gridSizes.Columns.Add("ResY", Resources.ConnectionGeneralProperties_CustomSizes_ResY_Text);
            Button buttonOK = new Button { Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Button_OK), Dock = DockStyle.Right };
            Button buttonCancel = new Button { Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Button_Cancel), Dock = DockStyle.Right, DialogResult = DialogResult.Cancel };
            Button buttonReset = new Button { Text = "...", Dock = DockStyle.Left, Width = 30 };
            new ToolTip().SetToolTip(buttonReset, Resources.ConnectionGeneralProperties_ResetSizes_Tooltip);
            buttonOK.Click += new EventHandler(buttonOK_Click);
            buttonReset.Click += delegate { ShowSizes(SizeComboItem.DefaultSizes()); };
            Panel panelButtons = new Panel { Dock = DockStyle.Bottom, Height = 28 };
            panelButtons.Controls.Add(buttonReset);
            panelButtons.Controls.Add(buttonOK);
            panelButtons.Controls.Add(buttonCancel);
            this.Controls.Add(this.gridSizes);
            this.Controls.Add(panelButtons);
            this.AcceptButton = buttonOK;
            this.CancelButton = buttonCancel;
            this.Text = Resources.ConnectionGeneralProperties_CustomSizes_Title;
            this.StartPosition = FormStartPosition.CenterParent;
            this.Size = new System.Drawing.Size(300, 320);
        }

        /// <summary>
        /// True once the sizes were saved.
        /// </summary>
        public bool Saved
        {
            get { return m_Saved; }
        }

        private void ShowSizes(List<SizeComboItem> sizes)
        {
            gridSizes.Rows.Clear();
            foreach (SizeComboItem size in sizes)
                gridSizes.Rows.Add(size.ResX, size.ResY);
        }

        /// <summary>
        /// Saves the rows that hold two positive numbers.
        /// </summary>
        private void buttonOK_Click(object sender, EventArgs e)
        {
            List<SizeComboItem> sizes = new List<SizeComboItem>();
            foreach (DataGridViewRow row in gridSizes.Rows)
            {
                int resX, resY;
                // Empty cells, including those of the grid's new-row placeholder, convert to an
                // empty string and fail TryParse, so they are dropped; for example 1024/768 is
                // kept, while 0/600 and abc/480 are not.
                if (int.TryParse(Convert.ToString(row.Cells[0].Value), out resX) && int.TryParse(Convert.ToString(row.Cells[1].Value), out resY) && resX > 0 && resY > 0)
                    sizes.Add(new SizeComboItem(resX, resY));
            }
            ConfigDb.SaveConfigurationValue(PreferencesTypes.ClientWindowSizes, sizes, typeof(List<SizeComboItem>));
            m_Saved = true;
            // Setting DialogResult closes the modal dialog; Cancel leaves Saved false and writes
            // nothing.
            DialogResult = DialogResult.OK;
        }
    }
}
