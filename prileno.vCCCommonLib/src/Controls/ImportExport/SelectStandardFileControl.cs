/*
 * Provides two wizard pages for import/export features: one asks for a file path and one for a
 * folder path, each through a text box with a browse button. ExportConfiguration switches each
 * page between reading and writing: it picks the save or open dialog, allows new folders in the
 * folder browser, chooses the header title, and lets validation accept a target that does not
 * exist yet. ValidateDetails shows a warning and returns false when its check fails. The file page
 * can also show an overwrite check box, whose state is read back through OverwriteData.
 */
using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using prileno.vCCAPI.Wizard;
using prileno.vCCCommonLib.Configuration;

namespace prileno.vCCCommonLib.Controls.ImportExport
{
    /// <summary>
    /// Wizard page of an import or export feature: the file to read or write.
    /// </summary>
    public class SelectStandardFileControl : UserControl, IWizardUserControl
    {
        private TextBox textBoxFileName = new TextBox();
        private Button buttonBrowse = new Button();
        private CheckBox checkBoxOverwrite = new CheckBox();

        public SelectStandardFileControl()
        {
            Label label = new Label { Text = GetResources.Res("SelectStandardFileControl.File.Text"), Location = new Point(12, 15), AutoSize = true };
            textBoxFileName.Location = new Point(12, 35);
            textBoxFileName.Width = 330;
            buttonBrowse.Text = "...";
            buttonBrowse.Location = new Point(348, 34);
            buttonBrowse.Width = 30;
            buttonBrowse.Click += buttonBrowse_Click;
            checkBoxOverwrite.Text = GetResources.Res("SelectStandardFileControl.Overwrite.Text");
            checkBoxOverwrite.Location = new Point(12, 65);
            checkBoxOverwrite.AutoSize = true;
            // Hidden until ShowOverwriteCheckBox is set, so a page that does not replace data
            // never offers the choice.
            checkBoxOverwrite.Visible = false;
            Controls.AddRange(new Control[] { label, textBoxFileName, buttonBrowse, checkBoxOverwrite });
        }

        /// <summary>True to choose a file to write, false to choose one to read.</summary>
        public bool ExportConfiguration { get; set; }
        /// <summary>
        /// Passed unchanged to the dialog's Filter; empty by default, which leaves the dialog
        /// without a filter.
        /// </summary>
        public string FileFilter { get; set; } = string.Empty;

        /// <summary>
        /// Backed by the text box, so a typed path and a browsed one are the same value.
        /// </summary>
        public string FileName
        {
            get { return textBoxFileName.Text; }
            set { textBoxFileName.Text = value; }
        }

        public bool ShowOverwriteCheckBox
        {
            get { return checkBoxOverwrite.Visible; }
            set { checkBoxOverwrite.Visible = value; }
        }

        /// <summary>Imported data replaces the existing data.</summary>
        public bool OverwriteData
        {
            // Stays false unless the user ticks the box, which first needs ShowOverwriteCheckBox
            // set to true.
            get { return checkBoxOverwrite.Checked; }
        }

        private void buttonBrowse_Click(object sender, EventArgs e)
        {
            // Export uses a save dialog, where a new name can be entered; import uses an open
            // dialog, which by default accepts only existing files.
            using (FileDialog dialog = ExportConfiguration ? (FileDialog)new SaveFileDialog() : new OpenFileDialog())
            {
                dialog.Filter = FileFilter;
                // Seeding the dialog with the current text opens it on the path already typed.
                dialog.FileName = FileName;
                // Cancelling leaves the typed name unchanged.
                if (dialog.ShowDialog(this) == DialogResult.OK)
                {
                    FileName = dialog.FileName;
                }
            }
        }

        #region IWizardUserControl Members

        public string HeaderTitle
        {
            get { return GetResources.Res(ExportConfiguration ? "SelectStandardFileControl.Export.Title" : "SelectStandardFileControl.Import.Title"); }
        }

        public string HeaderDescription
        {
            get { return GetResources.Res("SelectStandardFileControl.Description"); }
        }

        public bool WelcomePage
        {
            get { return false; }
        }

        /// <summary>
        /// A file must be named; one to read must exist.
        /// </summary>
        public bool ValidateDetails()
        {
            // Trim rejects a name of only spaces; for import, File.Exists is also false for a
            // directory path, so a path such as "C:\data" that names a folder is refused.
            if (FileName.Trim().Length == 0 || (!ExportConfiguration && !File.Exists(FileName)))
            {
                MessageBox.Show(this, GetResources.ResError("SelectStandardFileControl.NoFile.Text"), HeaderTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }
            return true;
        }

        #endregion
    }

    /// <summary>
    /// Wizard page of an import or export feature: the folder to read from or write to.
    /// </summary>
    public class SelectStandardFolderControl : UserControl, IWizardUserControl
    {
        private TextBox textBoxFolder = new TextBox();
        private Button buttonBrowse = new Button();

        public SelectStandardFolderControl()
        {
            Label label = new Label { Text = GetResources.Res("SelectStandardFolderControl.Folder.Text"), Location = new Point(12, 15), AutoSize = true };
            textBoxFolder.Location = new Point(12, 35);
            textBoxFolder.Width = 330;
            buttonBrowse.Text = "...";
            buttonBrowse.Location = new Point(348, 34);
            buttonBrowse.Width = 30;
            buttonBrowse.Click += buttonBrowse_Click;
            Controls.AddRange(new Control[] { label, textBoxFolder, buttonBrowse });
        }

        /// <summary>True to choose a folder to write to.</summary>
        public bool ExportConfiguration { get; set; }

        public string FolderName
        {
            get { return textBoxFolder.Text; }
            set { textBoxFolder.Text = value; }
        }

        private void buttonBrowse_Click(object sender, EventArgs e)
        {
            // The new-folder button is shown only for export, since an import source must already
            // exist.
            using (FolderBrowserDialog dialog = new FolderBrowserDialog { SelectedPath = FolderName, ShowNewFolderButton = ExportConfiguration })
            {
                if (dialog.ShowDialog(this) == DialogResult.OK)
                {
                    FolderName = dialog.SelectedPath;
                }
            }
        }

        #region IWizardUserControl Members

        public string HeaderTitle
        {
            get { return GetResources.Res(ExportConfiguration ? "SelectStandardFolderControl.Export.Title" : "SelectStandardFolderControl.Import.Title"); }
        }

        public string HeaderDescription
        {
            get { return GetResources.Res("SelectStandardFolderControl.Description"); }
        }

        public bool WelcomePage
        {
            get { return false; }
        }

        /// <summary>
        /// The folder must exist, or be named for an export.
        /// </summary>
        public bool ValidateDetails()
        {
            // As on the file page, an export folder only needs a name and is not checked for
            // existence, while an import folder must exist.
            if (FolderName.Trim().Length == 0 || (!ExportConfiguration && !Directory.Exists(FolderName)))
            {
                MessageBox.Show(this, GetResources.ResError("SelectStandardFolderControl.NoFolder.Text"), HeaderTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }
            return true;
        }

        #endregion
    }
}
