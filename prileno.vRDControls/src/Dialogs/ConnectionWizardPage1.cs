/*
 * First page of the connection wizard, where the user picks one of three ways to create
 * connections and, for the import, a CSV file. The controls are built in code in a top-down flow
 * panel, and the browse button fills the text box from a file dialog. ValidateDetails writes the
 * chosen method and the path back to the wizard and calls ShowPagesOfMethod, so only the page of
 * that method stays visible.
 */
using System.IO;
using System.Windows.Forms;
using prileno.vCCAPI.Wizard;
using prileno.vRDControls.Properties;

namespace prileno.vRDControls.Dialogs
{
    /// <summary>
    /// First page of the connection wizard: how the connections are created, and the CSV file of
    /// an import.
    /// </summary>
    public class ConnectionWizardPage1 : UserControl, IWizardUserControl, IWizardUserControlAccessParent
    {
        private readonly ConnectionWizard m_ConnectionWizard;
        /// <summary>
        /// Checked at the start so the default choice matches the wizard's default SelectedMethod,
        /// Methods.Item.
        /// </summary>
        private readonly RadioButton m_Item = new RadioButton { Text = Resources.ConnectionWizardPage1_RadioButtonItem_Text, AutoSize = true, Checked = true };
        private readonly RadioButton m_Import = new RadioButton { Text = Resources.ConnectionWizardPage1_RadioButtonImport_Text, AutoSize = true };
        private readonly RadioButton m_ImportAD = new RadioButton { Text = Resources.ConnectionWizardPage1_RadioButtonImportAD_Text, AutoSize = true };
        private readonly TextBox m_CSVFile = new TextBox { Width = 300 };

        public ConnectionWizardPage1(ConnectionWizard connectionWizard)
        {
            m_ConnectionWizard = connectionWizard;
            FlowLayoutPanel panel = new FlowLayoutPanel { Dock = DockStyle.Fill, FlowDirection = FlowDirection.TopDown };
            Button browse = new Button { Text = "...", Width = 30 };
            // Cancelling the file dialog leaves the typed path as it was.
            browse.Click += delegate
            {
                using (OpenFileDialog dialog = new OpenFileDialog { Filter = "CSV|*.csv" })
                {
                    if (dialog.ShowDialog() == DialogResult.OK)
                        m_CSVFile.Text = dialog.FileName;
                }
            };
            panel.Controls.AddRange(new Control[] { m_Item, m_Import, new Label { Text = Resources.ConnectionWizardPage1_LabelCSVFile_Text, AutoSize = true }, m_CSVFile, browse, m_ImportAD });
            Controls.Add(panel);
        }

        public string HeaderTitle
        {
            get { return Resources.ConnectionWizardPage1_HeaderTitle; }
        }

        public string HeaderDescription
        {
            get { return Resources.ConnectionWizardPage1_HeaderDescription; }
        }

        public bool WelcomePage
        {
            get { return false; }
        }

        public IDialogWizardTemplate WizardTemplate { get; set; }

        public bool ValidateDetails()
        {
            // The file is checked only for the CSV import; for the other methods any text is
            // accepted and still stored.
            if (m_Import.Checked && !File.Exists(m_CSVFile.Text))
            {
                MessageBox.Show(Resources.ConnectionWizardPage1_CSVFileNotFound, Resources.ConnectionWizard_Title_Text, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }
            // Maps the radio buttons to the enum: Item gives 1, Import gives 2, and otherwise
            // ImportAD gives 3.
            m_ConnectionWizard.SelectedMethod = (int)(m_Item.Checked ? ConnectionWizard.Methods.Item : m_Import.Checked ? ConnectionWizard.Methods.Import : ConnectionWizard.Methods.ImportAD);
            m_ConnectionWizard.CSVFilePath = m_CSVFile.Text;
            // Must come after SelectedMethod is set, because ShowPagesOfMethod reads it.
            m_ConnectionWizard.ShowPagesOfMethod();
            return true;
        }
    }
}
