/*
 * Hosts the connection properties editor as a wizard page and turns what the user entered into
 * work for the owning wizard. The constructor seeds the editor from the wizard's current tree
 * node, so that node must be set before the page is built. Navigation calls ValidateDetails, which
 * branches on the wizard's SelectedMethod: it either hands the wizard one new connection to
 * validate or passes the entered parameters on as a template for a batch. UserControlActivated
 * switches the editor between its plain, CSV and AD modes using the same SelectedMethod values.
 */
using System.Collections.Generic;

using prileno.vCCCommonLib.Dialogs;
using prileno.vCCCommonLib.Security;
using prileno.vCCAPI;
using prileno.vCCAPI.Wizard;
using prileno.vCCAPI.NewDialog;
using prileno.vRDCommonLib.Params;
using prileno.vRDCommonLib.Controls.ConnectionProperties.Credentials;
using prileno.vRDControls.TabPages;

namespace prileno.vRDControls.Dialogs
{
    public class ConnectionWizardPage2 : System.Windows.Forms.UserControl, IWizardUserControl , IWizardUserControlAccessParent, IWizardUserControlActivated
    {
        /// <summary> 
        /// Erforderliche Designervariable.
        /// </summary>
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// Editor whose ConnectionParams are both seeded by the constructor and read back by
        /// ValidateDetails.
        /// </summary>
        private prileno.vRDCommonLib.Controls.ConnectionPropertiesControl m_connectionPropertiesControl;
        /// <summary>
        /// Owning wizard; it supplies the current tree node and SelectedMethod, and receives
        /// NewData and the batch flag.
        /// </summary>
        private ConnectionWizard m_ConnectionWizard;
        private IDialogWizardTemplate m_WizardTemplate = null;

        #region Init, shutdown
        /// <summary>
        /// Konstruktorusage of C#
        /// </summary>
        public ConnectionWizardPage2(ConnectionWizard connectionWizard)
        {
            InitializeComponent();
            m_ConnectionWizard = connectionWizard;
            
            // The new connection starts with the security group assignments of the current tree
            // node, read as a connection folder, and uses that node's Id as its parent.
            ConnectionParams conParams = new ConnectionParams();
            conParams.SecurityParams = SecurityAccessor.GetSecurityGroupAssignmentsForItem(m_ConnectionWizard.CurrentTreeNodeItem.Id, ObjectTypes.FolderConn);
            conParams.ParentId = m_ConnectionWizard.CurrentTreeNodeItem.Id;
            this.m_connectionPropertiesControl.ConnectionParams = conParams;

            this.m_connectionPropertiesControl.AutoFillServerName = true;

            // Creating and editing credentials from inside the editor goes to the shared
            // MenuHandler handlers.
            this.m_connectionPropertiesControl.New_Credential += new ConnectionControlNew_CredentialDelegate(MenuHandler.OnNew_Credential);
            this.m_connectionPropertiesControl.Edit_Credential += new ConnectionControlEdit_CredentialDelegate(MenuHandler.OnEdit_Credential);
            this.m_connectionPropertiesControl.ParentFolderId = m_ConnectionWizard.CurrentTreeNodeItem.Id;	        
        }
        #endregion

        #region Component Designer generated code
        /// <summary>
        /// Bereinigt alle verwendeten Ressourcen.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            if( disposing )
            {
                if(components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose( disposing );
        }

        /// <summary>
        /// Erforderliche Methode für die Designerunterstützung.
        /// Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
        /// </summary>
        private void InitializeComponent()
        {
            this.m_connectionPropertiesControl = new prileno.vRDCommonLib.Controls.ConnectionPropertiesControl();
            this.SuspendLayout();
            // 
            // m_connectionPropertiesControl
            // 
            this.m_connectionPropertiesControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_connectionPropertiesControl.Location = new System.Drawing.Point(0, 0);
            this.m_connectionPropertiesControl.Name = "m_connectionPropertiesControl";
            this.m_connectionPropertiesControl.Size = new System.Drawing.Size(530, 265);
            this.m_connectionPropertiesControl.TabIndex = 0;
            // 
            // ConnectionWizardPage2
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.Controls.Add(this.m_connectionPropertiesControl);
            this.Name = "ConnectionWizardPage2";
            this.Size = new System.Drawing.Size(530, 400);
            this.ResumeLayout(false);
            this.Dock = System.Windows.Forms.DockStyle.Fill;

        }
        #endregion

        #region IWizardUserControl Member

        public string HeaderTitle
        {
            get
            {
                return prileno.vRDControls.Properties.Resources.ConnectionWizardPage2_HeaderTitle;
            }
        }

        public string HeaderDescription
        {
            get
            {
                return prileno.vRDControls.Properties.Resources.ConnectionWizardPage2_HeaderDescription;
            }
        }

        public bool WelcomePage
        {
            get { return false; }
        }

        public bool ValidateDetails()
        {
            // Method 1 creates one connection: the entered parameters are wrapped as a ConnDef
            // NewDialogData under the connection name and stored on the wizard, and the page is
            // valid only if the wizard's validator returns CheckOkay.
            if (m_ConnectionWizard.SelectedMethod == 1)
            {
                m_ConnectionWizard.CreateByList = false;

                ConnectionParams conParams = m_connectionPropertiesControl.ConnectionParams;
                // fill new data
                NewDialogData newData = new NewDialogData();

                newData.NewText = conParams.GeneralParams.ConnectionName;
                newData.NewExtensionObject = conParams;
                newData.ObjectType = ObjectTypes.ConnDef;

                m_ConnectionWizard.NewData = newData;
                return (m_ConnectionWizard.ValidateNewData.Validate(m_ConnectionWizard.NewData) == ValidateResults.CheckOkay);
            }
            else if (m_ConnectionWizard.SelectedMethod == 2)
            {
                // Method 2 marks a list-based creation, starts an empty NewDialogDataList and
                // passes the entered parameters to Page2.CreateItems; this branch always reports
                // success.
                m_ConnectionWizard.CreateByList = true;
                m_ConnectionWizard.NewDialogDataList = new List<NewDialogData>();

                m_ConnectionWizard.Page2.CreateItems(m_connectionPropertiesControl.ConnectionParams);
                return true;
            }
            else
            {
                // Any other SelectedMethod value defers both the work and the validity result to
                // Page3.CreateItems.
                return m_ConnectionWizard.Page3.CreateItems(m_connectionPropertiesControl.ConnectionParams);
            }
        }

        public IDialogWizardTemplate WizardTemplate
        {
            get
            {
                return m_WizardTemplate;
            }
            set
            {
                m_WizardTemplate = value;
            }
        }

        #endregion

        public void UserControlActivated()
        {
            // Each known method leaves exactly one mode on, or none for method 1; any other
            // SelectedMethod value leaves the editor's modes unchanged.
            if (m_ConnectionWizard.SelectedMethod == 1)
            {
                m_connectionPropertiesControl.CsvMode = false;
                m_connectionPropertiesControl.AdMode = false;
            }
            else if (m_ConnectionWizard.SelectedMethod == 2)
            {
                m_connectionPropertiesControl.AdMode = false;
                m_connectionPropertiesControl.CsvMode = true;
            }
            else if (m_ConnectionWizard.SelectedMethod == 3)
            {
                m_connectionPropertiesControl.CsvMode = false;
                m_connectionPropertiesControl.AdMode = true;
            }

            ((DialogWizardTemplate)m_WizardTemplate).HelpTopicId = 8903;
        }
    }
}
