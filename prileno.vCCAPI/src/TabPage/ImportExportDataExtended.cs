using System.Collections.Generic;
using System.Windows.Forms;

namespace prileno.vCCAPI.TabPage
{
    /// <summary>
    /// An import/export feature with its wizard pages and the tab page that published it.
    /// </summary>
    public class ImportExportDataExtended : ImportExportData
    {
        /// <summary>
        /// Creates a new instance of the ImportExportDataExtended class.
        /// </summary>
        public ImportExportDataExtended(string featureName, UserControl featureUserControl, bool executeOnAllTabPages)
            : base(featureName, featureUserControl, executeOnAllTabPages)
        {
        }

        /// <summary>
        /// Wizard page of the feature's main control.
        /// </summary>
        public int Page { get; set; }

        /// <summary>
        /// Wizard pages of the feature's extended controls.
        /// </summary>
        public List<int> ExtendedPages { get; set; }

        /// <summary>
        /// The tab page that published the feature.
        /// </summary>
        public ITabPageType PublishedByTabPage { get; set; }
    }
}
