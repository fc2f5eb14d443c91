using System.Collections.Generic;
using System.Windows.Forms;
using prileno.vCCAPI;
using prileno.vCCAPI.NewDialog;
using prileno.vCCCommonLib.Dialogs;
using prileno.vRDControls.Properties;

namespace prileno.vRDControls.Dialogs
{
    /// <summary>
    /// Creates connections: one with its settings, a list read from a CSV file, or the computers
    /// of a directory, each from the settings entered in the wizard.
    /// </summary>
    public class ConnectionWizard : ICustomNewDialog, ICustomNewDialogList
    {
        /// <summary>
        /// The ways to create connections; the number is the page 1 choice.
        /// </summary>
        public enum Methods
        {
            Item = 1,
            Import = 2,
            ImportAD = 3,
            Custom = Import
        }

        private const int KEY_METHOD = 1;
        private const int KEY_CSV = 2;
        private const int KEY_AD = 3;
        private const int KEY_PROPERTIES = 4;

        private DialogWizardTemplate m_Wizard;

        public ITreeNodeItem CurrentTreeNodeItem { get; set; }
        public NewDialogData NewData { get; set; }
        public INodeObjectType NodeObjectType { get; set; }
        public ValidateNewData ValidateNewData { get; set; }
        public bool CreateByList { get; set; }
        public List<NewDialogData> NewDialogDataList { get; set; }

        public int SelectedMethod { get; set; } = (int)Methods.Item;
        public string CSVFilePath { get; set; } = string.Empty;

        /// <summary>
        /// Set when the CSV file is already chosen: the wizard starts at its preview.
        /// </summary>
        public bool CSVImp { get; set; }

        /// <summary>
        /// The preview of the CSV file, which creates its connections.
        /// </summary>
        public ConnectionWizardPage3 Page2 { get; private set; }

        /// <summary>
        /// The computers of a directory, which creates their connections.
        /// </summary>
        public ConnectionWizardPage4 Page3 { get; private set; }

        public DialogResult StartDialog()
        {
            m_Wizard = new DialogWizardTemplate();
            m_Wizard.Title = Resources.ConnectionWizard_Title_Text;
            Page2 = new ConnectionWizardPage3(this);
            Page3 = new ConnectionWizardPage4(this);
            m_Wizard.AddDetailUserControl(new ConnectionWizardPage1(this), KEY_METHOD);
            m_Wizard.AddDetailUserControl(Page2, KEY_CSV);
            m_Wizard.AddDetailUserControl(Page3, KEY_AD);
            m_Wizard.AddDetailUserControl(new ConnectionWizardPage2(this), KEY_PROPERTIES);
            m_Wizard.SetPageVisibleStateByKey(KEY_METHOD, !CSVImp);
            ShowPagesOfMethod();
            return m_Wizard.ShowWizard();
        }

        /// <summary>
        /// Only the pages of the chosen method are shown.
        /// </summary>
        public void ShowPagesOfMethod()
        {
            m_Wizard.SetPageVisibleStateByKey(KEY_CSV, SelectedMethod == (int)Methods.Import);
            m_Wizard.SetPageVisibleStateByKey(KEY_AD, SelectedMethod == (int)Methods.ImportAD);
        }
    }
}
