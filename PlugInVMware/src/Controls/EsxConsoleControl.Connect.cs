/*
 * Opens a VM console inside panel1 through a fixed chain: the item's stored connection XML names a
 * host item, whose sync XML gives the host address and credential id. Those credentials log the
 * engine environment in, and the console call then fills the panel. Any missing link returns false
 * before the engine is touched; only full success raises OnConnected.
 */
using System.Windows.Forms;
using CloudAdminAPI.Interfaces;
using CloudAdminCommon.Access;
using CloudAdminCommon.DataObjects;
using CloudAdminCommon.Helper;
using CommonHelper.Helper;
using PlugInVMware.DataObjects;
using prileno.vSIT2;
using prileno.vVE;
using prileno.vVE.vVM.Frontend;
using static CloudAdminAPI.BaseIds;

namespace PlugInVMware.Controls
{
    public partial class EsxConsoleControl
    {
        /// <summary>
        /// Opens the console of the connection's machine on the host of its sync folder, with the
        /// folder's credentials (or the ones given); false when the console can't be opened.
        /// </summary>
        public bool Connect(ConnectionParameter connectionParameter, CredentialsParameter credentialsParameter)
        {
            // Stored before any check, so Reconnect and the VM action handlers reuse them even
            // when this attempt fails.
            m_ConnParams = connectionParameter;
            m_CredParams = credentialsParameter;
            IBaseItem item = connectionParameter.BaseItem;
            var machine = (EsxMachineProperties)SerializerFunctions.GetObjectFromXmlString(typeof(EsxMachineProperties),
                DataAccessor.PropertiesGet(item.ItemId, item.NodeTypeId, NodeRolePropertyIds.VMware_Connection));
            IBaseItem syncFolder = machine == null ? null : DataAccessor.BaseItemGet(machine.EsxHostId);
            var sync = syncFolder == null ? null : (EsxSyncProperties)SerializerFunctions.GetObjectFromXmlString(typeof(EsxSyncProperties),
                DataAccessor.PropertiesGet(syncFolder.ItemId, syncFolder.NodeTypeId, NodeRolePropertyIds.VMware_Folder_Sync));
            if (sync == null)
                return false;
            // Credentials passed in take priority; otherwise the sync's credential id is looked
            // up. A credential set to always prompt cannot be used here, so Connect stops.
            CredentialsParameter creds = credentialsParameter ?? StandardItemHelper.GetCredentials(sync.CredId);
            if (creds == null || creds.CredentialsProperties.AlwaysPromptForPassword)
                return false;

            m_Env.ServerAddress = sync.EsxHost;
            // Domain "corp" with Username "admin" gives "corp\admin"; an empty domain leaves
            // "admin".
            m_Env.Username = string.IsNullOrEmpty(creds.CredentialsProperties.Domain) ? creds.CredentialsProperties.Username
                : creds.CredentialsProperties.Domain + "\\" + creds.CredentialsProperties.Username;
            m_Env.Password = vSecureIT2.GetClearTextPassword(creds.CredentialsProperties.Password);
            m_Environment.ConnectEnvironment(m_Env);

            m_VirtualMachine.Identifier = item.ExternalId;
            m_VirtualMachine.Name = item.Text;
            m_VirtualMachine.VMVirtualEnvironment = m_Env;
            Control ctrl = panel1;
            GetConsoleResult gcr = VMwareLogicHelperClass.GetConsole(m_Environment, item.ExternalId, ref ctrl);
            if (gcr.Result != FunctionResults.Success)
                return false;
            m_VirtualMachine = gcr.VMObject;
            // If the panel's first control is not a console, m_EsxConsole keeps its earlier value,
            // and Ctrl+Alt+Del or Disconnect act on that.
            if (panel1.Controls.Count > 0 && panel1.Controls[0] is ESXConsoleControlBase)
                m_EsxConsole = (ESXConsoleControlBase)panel1.Controls[0];
            OnConnected?.Invoke(this);
            return true;
        }
    }
}
