using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using prileno.vCCAPI.TabPage;
using prileno.vCCAPI.Wizard;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Dialogs;

namespace prileno.vCCCommonLib.Controls.ImportExport
{
    /// <summary>
    /// First wizard page of the import/export wizard: picks one of the features that the tab pages
    /// publish and shows that feature's pages only.
    /// </summary>
    public class SelectFeature : UserControl, IWizardUserControl, IWizardUserControlAccessParent
    {
        private ListBox listBoxFeatures = new ListBox();
        private List<ImportExportDataExtended> m_Features = new List<ImportExportDataExtended>();

        public SelectFeature()
        {
            Label label = new Label { Text = GetResources.Res("SelectFeature.Feature.Text"), Location = new Point(12, 15), AutoSize = true };
            listBoxFeatures.Location = new Point(12, 35);
            listBoxFeatures.Size = new Size(366, 150);
            listBoxFeatures.DisplayMember = "FeatureName";
            listBoxFeatures.SelectedIndexChanged += delegate { ShowFeaturePages(listBoxFeatures.SelectedItem as ImportExportDataExtended); };
            Controls.AddRange(new Control[] { label, listBoxFeatures });
        }

        public IDialogWizardTemplate WizardTemplate { get; set; }

        /// <summary>
        /// The features to choose from; disabled ones are not offered.
        /// </summary>
        public List<ImportExportDataExtended> ImportExportFeatures
        {
            get { return m_Features; }
            set
            {
                m_Features = value;
                listBoxFeatures.Items.Clear();
                foreach (ImportExportDataExtended feature in m_Features)
                {
                    if (feature.Enabled)
                        listBoxFeatures.Items.Add(feature);
                }
            }
        }

        /// <summary>
        /// The chosen feature, null until one is chosen.
        /// </summary>
        public ImportExportDataExtended SelectedFeature { get; private set; }

        /// <summary>
        /// Chooses the first feature (the wizard then starts on its page).
        /// </summary>
        public void SetFirstFeature()
        {
            SelectedFeature = m_Features.Count > 0 ? m_Features[0] : null;
        }

        #region IWizardUserControl Members

        public string HeaderTitle
        {
            get { return GetResources.Res("SelectFeature.Title"); }
        }

        public string HeaderDescription
        {
            get { return GetResources.Res("SelectFeature.Description"); }
        }

        public bool WelcomePage
        {
            get { return false; }
        }

        /// <summary>
        /// A feature must be chosen.
        /// </summary>
        public bool ValidateDetails()
        {
            SelectedFeature = listBoxFeatures.SelectedItem as ImportExportDataExtended;
            if (SelectedFeature == null)
            {
                MessageBox.Show(this, GetResources.ResError("SelectFeature.NoFeature.Text"), HeaderTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }
            return true;
        }

        /// <summary>
        /// Shows the pages of the chosen feature and hides those of all others, so the wizard's
        /// buttons lead through them.
        /// </summary>
        private void ShowFeaturePages(ImportExportDataExtended selected)
        {
            DialogWizardTemplate wizard = WizardTemplate as DialogWizardTemplate;
            if (wizard == null)
                return;
            foreach (ImportExportDataExtended feature in m_Features)
            {
                wizard.SetPageVisibleState(feature.Page, feature == selected);
                if (feature.ExtendedPages != null)
                {
                    foreach (int page in feature.ExtendedPages)
                        wizard.SetPageVisibleState(page, feature == selected);
                }
            }
            wizard.SetButtons();
        }

        #endregion
    }
}
