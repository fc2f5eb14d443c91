/*
 * Bundles what one import/export feature needs: its name, a main UserControl, an optional list of
 * extra controls, and flags for running on every tab page and being enabled. All state is plain
 * read/write properties with no validation; callers build it through either constructor and may
 * change any value later.
 */
using System.Collections.Generic;
using System.Windows.Forms;

namespace prileno.vCCAPI.TabPage
{
    /// <summary>
    /// Defines an collection named ImportExportData
    /// with needed data for the import/export manager.
    /// </summary>
    public class ImportExportData
    {
        private string m_FeatureName;
        private UserControl m_FeatureUserControl;
        /// <summary>
        /// Neither constructor sets this, so it stays null until assigned through the property.
        /// </summary>
        private List<UserControl> m_FeatureExtendedUserControls;
        private bool m_ExecuteOnAllTabPages;
        /// <summary>
        /// Starts true with both constructors; only the Enabled setter can turn it off.
        /// </summary>
        private bool m_Enabled = true;

        /// <summary>
        /// Creates a new instance of the ImportExportData class.
        /// </summary>
        public ImportExportData(string featureName, UserControl featureUserControl)
        {
            this.m_FeatureName = featureName;
            this.m_FeatureUserControl = featureUserControl;
            // Same result as the three-argument constructor given false; the field would default
            // to false anyway, so this only makes the default explicit.
            this.m_ExecuteOnAllTabPages = false;
        }

        /// <summary>
        /// Creates a new instance of the ImportExportData class.
        /// </summary>
        public ImportExportData(string featureName, UserControl featureUserControl, bool executeOnAllTabPages)
        {
            this.m_FeatureName = featureName;
            this.m_FeatureUserControl = featureUserControl;
            this.m_ExecuteOnAllTabPages = executeOnAllTabPages;
        }

        public string FeatureName
        {
            get
            {
                return this.m_FeatureName;
            }
            set
            {
                this.m_FeatureName = value;
            }
        }

        public UserControl FeatureUserControl
        {
            get
            {
                return this.m_FeatureUserControl;
            }
            set
            {
                this.m_FeatureUserControl = value;
            }
        }

        /// <summary>
        /// Returns the stored list reference itself, so a caller's additions or removals are seen
        /// by every holder of this object.
        /// </summary>
        public List<UserControl> FeatureExtendedUserControls
        {
            get
            {
                return this.m_FeatureExtendedUserControls;
            }
            set
            {
                this.m_FeatureExtendedUserControls = value;
            }
        }

        public bool ExecuteOnAllTabPages
        {
            get
            {
                return this.m_ExecuteOnAllTabPages;
            }
            set
            {
                this.m_ExecuteOnAllTabPages = value;
            }
        }

        public bool Enabled
        {
            set
            {
                this.m_Enabled = value;
            }
            get
            {
                return this.m_Enabled;
            }
        }
    }
}
