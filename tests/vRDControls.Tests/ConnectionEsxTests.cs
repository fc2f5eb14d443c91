/*
 * Builds an ESX-synchronised folder holding one virtual machine connection, then drives that
 * connection's power and console items from the menu. The ESX server name is registered with a
 * user and password, and a direct ESXEnvironment connection reads the machine "web01" and later
 * its power state. The stored credential and the folder's sync settings use the same user and
 * password. The folder and the connection are inserted through the module's InsertDynamicDataItem,
 * and the connection is tied to the machine by its ExternalIdent. The console check shows the
 * desktop window and walks the nested controls with AllControls.
 */
using System.Linq;
using System.Windows.Forms;
using prileno.vCCAPI;
using prileno.vCCAPI.Common;
using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.ModuleAccess;
using prileno.vCCDesktopFrontend.Controls;
using prileno.vRDCommonLib;
using prileno.vRDCommonLib.Params;
using prileno.vRDControls.DockControls;
using prileno.vRDResources;
using prileno.vSIT2;
using PowerState = prileno.vVE.PowerState;
using VirtualEnvironment = prileno.vVE.VirtualEnvironment;
using VirtualMachine = prileno.vVE.VirtualMachine;
using prileno.vVE.vVM;
using prileno.vVE.vVM.Frontend;
using TD.SandDock;
using Vim25Api.StandIn;
using Xunit;

namespace prileno.vRDControls.Tests
{
    /// <summary>
    /// A virtual machine connection in a folder synchronised with an ESX server (the vSphere
    /// stand-in): its power actions and console from the connection menu.
    /// </summary>
    public class ConnectionEsxTests
    {
        /// <summary>
        /// Resource key of the ESX submenu, passed to ConnectionMenu.Click before each ESX item
        /// key.
        /// </summary>
        private const string ESX = "Connection_MenuExtension_AdminESX";

        [Fact]
        public void EsxMenu_SwitchesTheMachineAndOpensItsConsole()
        {
            TopicTreeViewControl tree = MenuTree.Open();
            // Registers the server with the user and password that both the direct environment and
            // the folder's credential use below.
            VSphereServers.Register("esx-vrd", "root", "Pa55word");
            VirtualEnvironment environment = new VirtualEnvironment { ServerAddress = "esx-vrd", Username = "root", Password = "Pa55word", Port = 443 };
            ESXEnvironment esx = new ESXEnvironment(environment);
            // This direct connection is independent of the menu; it supplies the machine's
            // identifier and lets the test read the power state afterwards.
            Assert.True(esx.ConnectEnvironment4Job(environment));
            VirtualMachine web01 = esx.GetVirtualMachineOrTemplateByName("web01", false);

            StoreManager.StoreProvider.OpenConnection();
            CredentialsParams creds = StoreManager.StoreProvider.GetCredentials(MenuTree.CredentialId);
            creds.UserName = "root";
            creds.PasswordPrompt = false;
            creds.Password = vSecureIT2.SetClearTextPassword("Pa55word");
            StoreManager.StoreProvider.SetCredentials(creds.Id, creds);
            StoreManager.StoreProvider.CloseConnection();
            // The tree items are inserted through the remote desktop module's data, the same store
            // MenuTree.Open reads.
            ModuleStructure module = (ModuleStructure)ModuleAccessor.GetModule(prileno.vCCAPI.Modules.ModuleTypes.RemoteDesktop).ModuleData.ModuleOriginal;
            // InsertDynamicDataItem returns the new ids through ref; folderId then becomes the
            // connection's parent.
            int folderId = 0, vmId = 0;
            string externalId = string.Empty;
            FolderParams folder = new FolderParams { Name = "ESX" };
            // Marks the folder as synchronised with the ESX server "esx-vrd", using the credential
            // set up above.
            folder.SyncParams.Type = FolderSyncType.ESXSync;
            folder.SyncParams.Source = "esx-vrd";
            folder.SyncParams.CredId = creds.Id;
            // ParentId 0 puts the folder at the top of the tree.
            module.InsertDynamicDataItem(new TreeNodeItem { ObjectType = ObjectTypes.Folder, ParentId = 0 }, folder, ref folderId, ref externalId);
            ConnectionParams vm = new ConnectionParams();
            vm.GeneralParams.ConnectionName = "web01";
            vm.GeneralParams.ServerName = "web01";
            // ExternalIdent links the connection to web01, so the ESX items act on that machine.
            vm.GeneralParams.ExternalIdent = web01.Identifier;
            module.InsertDynamicDataItem(new TreeNodeItem { ObjectType = ObjectTypes.Connection, ParentId = folderId }, vm, ref vmId, ref externalId);
            StoreManager.ClearCache();
            tree.RefreshTree();
            MenuTree.Select(tree, vmId);

            // Power off asks for confirmation first.
            ConnectionMenu.AnswerYes(() => ConnectionMenu.Click(tree, ESX, "Connection_MenuExtension_ESXPowerOff"));
            // The machine is read again through the direct connection so the state after the menu
            // action is seen.
            Assert.Equal(PowerState.PowerOff, esx.GetVirtualMachineOrTemplate(web01.Identifier, false).PowerStatus);

            // The console opens as a dock control of the desktop window, so the window is shown
            // for the check and hidden in finally.
            Form desktop = DesktopAccessor.DesktopInterface.DesktopWindow;
            desktop.Show();
            try
            {
                ConnectionMenu.Click(tree, ESX, "Connection_MenuExtension_ESXConsole");
                // Exactly one console control must exist among all dock controls.
                EsxConsoleControl console = ((SandDockManager)DesktopAccessor.DesktopInterface.SandDockManager).GetDockControls()
                    .SelectMany(c => c.Controls.OfType<EsxConsoleControl>()).Single();
                // The screen sits deeper in the console's control tree, so AllControls searches
                // every level.
                ESXConsoleControlBase screen = AllControls(console).OfType<ESXConsoleControlBase>().Single();
                Assert.True(screen.IsConnected);
                Assert.Equal(web01.Identifier, screen.VirtualMachine.Identifier);
            }
            finally
            {
                desktop.Hide();
            }
        }

        /// <summary>
        /// Lazily yields every descendant depth first, each control before its own children; a
        /// control with no children yields nothing.
        /// </summary>
        private static System.Collections.Generic.IEnumerable<Control> AllControls(Control parent)
        {
            foreach (Control child in parent.Controls)
            {
                yield return child;
                foreach (Control grandChild in AllControls(child))
                    yield return grandChild;
            }
        }
    }
}
