/*
 * A user control that shows and edits one SSH connection's properties: port, compression, PuTTY
 * session, log file and append flag. The Properties setter fills the controls from a clone of the
 * given object, and the getter copies the controls back into a lazily created object. A LostFocus
 * handler on every nested control repeats that read, so the object follows each edit. The
 * configure and store buttons open an external tool and then reload the session list, keeping the
 * earlier choice. CustomizePropertiesWithMultiEditTags merges an edited object into an existing
 * one for multi-edit, field by field.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Windows.Forms;
using CloudAdminAPI.Interfaces;
using PlugInSSHTelnet.DataObjects;
using PlugInSSHTelnet.Dialogs;
using PlugInSSHTelnet.Helper;
using PlugInSSHTelnet.Properties;

namespace PlugInSSHTelnet.Controls
{
    public partial class SSHConnectionPropertiesControl : UserControl, IPropertiesControl,
                                                          IPropertiesControlMultiEditCustomizeProperties
    {
        /// <summary>
        /// Created on the first GetProperties call and then updated in place, so later reads of
        /// Properties return the same instance.
        /// </summary>
        private SSHConnectionProperties m_Properties;
        /// <summary>
        /// Holds the clone made by the setter, or a new default instance; the controls are filled
        /// from it.
        /// </summary>
        private SSHConnectionProperties m_OrgProperties;
        private bool m_ReadOnly;

        #region Initialize

        public SSHConnectionPropertiesControl()
        {
            InitializeComponent();
            LocalizeControls();
            // The session list is filled before any Properties assignment, because SetProperties
            // selects a session from this list.
            PuttyHelper.FillPuTTYSessionCombo(comboBoxExSession);
            RegisterFocusLostHandlers(Controls);
        }

        /// <summary>
        /// Recurses into the child controls before hooking each one, so controls inside
        /// tableLayoutPanel1 are reached as well as the panel itself.
        /// </summary>
        private void RegisterFocusLostHandlers(Control.ControlCollection controls)
        {
            foreach (Control control in controls)
            {
                RegisterFocusLostHandlers(control.Controls);
                control.LostFocus += ValueChanged;
            }
        }

        /// <summary>
        /// Any focus loss re-reads all fields, not just the one that lost focus.
        /// </summary>
        private void ValueChanged(object sender, EventArgs e)
        {
            GetProperties();
        }

        private void LocalizeControls()
        {
            labelXGeneral.Text = Resources.Properties_General_Caption;
            labelXPutty.Text = Resources.Properties_Putty_Caption;
            labelPort.Text = Resources.Properties_Port;
            labelSession.Text = Resources.Properties_Session;
            checkBoxCompression.Text = Resources.Properties_Compression;
            labelLogFile.Text = Resources.Properties_Logfile;
            checkBoxAppendLog.Text = Resources.Properties_AppendLogfile;
            labelXLogSettings.Text = Resources.Properties_Log_Caption;
            buttonXBrowseLogfile.Text = CloudAdminResources.Resources.ButtonBrowse;
            buttonXConfigure.Text = Resources.Properties_ConfigurePutty;
            buttonXPuttyStore.Text = Resources.Properties_PuttyStore;
        }

        #endregion

        #region Implementation of IPropertiesControl

        public object Properties
        {
            get
            {
                // Re-reads the controls first, so a value typed into a field that still has focus
                // is included.
                GetProperties();
                return m_Properties;
            }
            set
            {
                // A null value or any other type gives a default SSHConnectionProperties instead
                // of an error.
                if (value is SSHConnectionProperties)
                {
                    m_OrgProperties = (SSHConnectionProperties)((SSHConnectionProperties)value).Clone();
                }
                else
                {
                    m_OrgProperties = new SSHConnectionProperties();
                }
                SetProperties(m_OrgProperties);
            }
        }

        #endregion

        #region Private functions

        private void SetProperties(SSHConnectionProperties props)
        {
            checkBoxCompression.Checked = props.Compression;
            textBoxPort.Text = props.Port;
            PuttyHelper.SelectPuttySessionItem(comboBoxExSession, props.PuTTYSession);
            textBoxLogFile.Text = props.Logfile;
            checkBoxAppendLog.Checked = props.AppendLogFile;
        }

        private void GetProperties()
        {
            if (m_Properties == null)
            {
                m_Properties = new SSHConnectionProperties();
            }
            m_Properties.Compression = checkBoxCompression.Checked;
            m_Properties.Port = textBoxPort.Text;
            // Stores the Value of the selected PuttySessionComboItem, not its display text.
            m_Properties.PuTTYSession = ((PuttySessionComboItem) comboBoxExSession.SelectedItem).Value;
            m_Properties.AppendLogFile = checkBoxAppendLog.Checked;
            m_Properties.Logfile = textBoxLogFile.Text;
        }

        #endregion

        /// <summary>
        /// Text boxes use ReadOnly rather than Enabled, so their text stays selectable while
        /// editing is blocked.
        /// </summary>
        public bool ReadOnly
        {
            set
            {
                m_ReadOnly = value;
                labelPort.Enabled = !value;
                labelSession.Enabled = !value;
                checkBoxCompression.Enabled = !value;
                textBoxPort.ReadOnly = value;
                comboBoxExSession.Enabled = !value;
                textBoxLogFile.ReadOnly = value;
                checkBoxAppendLog.Enabled = !value;
                buttonXConfigure.Enabled = !value;
                buttonXBrowseLogfile.Enabled = !value;
                labelLogFile.Enabled = !value;
            }
        }

        private void buttonXConfigure_Click(object sender, EventArgs e)
        {
            // Starts "putty" and blocks until it exits, then rebuilds the session list, because
            // sessions may have been added or removed in the meantime.
            var pro = new ProcessStartInfo();
            pro.FileName = "putty";
            // The current selection is captured before the list is rebuilt, so it can be selected
            // again by its value afterwards.
            string selectedSession = ((PuttySessionComboItem) comboBoxExSession.SelectedItem).Value;
            Process proc = Process.Start(pro);
            proc.WaitForExit();
            PuttyHelper.FillPuTTYSessionCombo(comboBoxExSession);
            PuttyHelper.SelectPuttySessionItem(comboBoxExSession, selectedSession);
        }
        
        private void buttonXPuttyStore_Click(object sender, EventArgs e)
        {
            // Same capture, refill and reselect sequence as the configure button, here around the
            // modal store dialog.
            string selectedSession = ((PuttySessionComboItem)comboBoxExSession.SelectedItem).Value;
            var dlg = new PuttyStoreDialog();
            dlg.ShowDialog();
            PuttyHelper.FillPuTTYSessionCombo(comboBoxExSession);
            PuttyHelper.SelectPuttySessionItem(comboBoxExSession, selectedSession);
        }

        private void buttonXBrowseLogfile_Click(object sender, EventArgs e)
        {
            var dialog = new SaveFileDialog();
            dialog.RestoreDirectory = true;
            // Display text and pattern are both "*.log", so only .log files are listed.
            dialog.Filter = "*.log|*.log";
            if (dialog.ShowDialog(this) == DialogResult.OK)
            {
                textBoxLogFile.Text = dialog.FileName;
            }
        }

        /// <summary>
        /// Starts from a clone of the old properties and copies only the fields whose tag is
        /// present. The tags match the MultiEdit CheckBoxX tags in the designer, without the
        /// "MultiEdit:" prefix. Example: old Port "22", new Port "2222", tags ["SshPort"] gives
        /// Port "2222", and every other field keeps its old value. Returns null when either
        /// argument is not SSHConnectionProperties.
        /// </summary>
        public object CustomizePropertiesWithMultiEditTags(object oldProperties, object customizedProperties, List<string> multiEditTags)
        {
            if (oldProperties is SSHConnectionProperties && customizedProperties is SSHConnectionProperties)
            {
                var clone = (SSHConnectionProperties) ((SSHConnectionProperties) oldProperties).Clone();
                var newProps = (SSHConnectionProperties) customizedProperties;

                if (multiEditTags.Contains("SshPort"))
                {
                    clone.Port = newProps.Port;
                }

                if (multiEditTags.Contains("SshCompression"))
                {
                    clone.Compression = newProps.Compression;
                }

                if (multiEditTags.Contains("SshSession"))
                {
                    clone.PuTTYSession = newProps.PuTTYSession;
                }

                if (multiEditTags.Contains("SshLogfile"))
                {
                    clone.Logfile = newProps.Logfile;
                }

                if (multiEditTags.Contains("SshAppendLog"))
                {
                    clone.AppendLogFile = newProps.AppendLogFile;
                }

                return clone;
            }
            return null;
        }

    }
}
