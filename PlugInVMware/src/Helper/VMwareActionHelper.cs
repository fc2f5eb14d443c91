/*
 * Runs one power action on each listed machine item against the ESX host of its sync folder. For
 * each id it reads the machine's connection properties, follows their host id to a sync folder,
 * and reads that folder's sync properties for the host address and credential id. It then resolves
 * those credentials, connects an ESX environment with them, and calls the matching method on a
 * virtual machine built from the item's external id and text. Items without credentials, and
 * actions whose result is not Success, are reported as error messages, and the loop goes on with
 * the next item.
 */
using System;
using System.Collections.Generic;
using CloudAdminAPI.Access;
using CloudAdminAPI.Interfaces;
using CloudAdminCommon.Access;
using CloudAdminCommon.DataObjects;
using CloudAdminCommon.Helper;
using CommonHelper.Helper;
using PlugInVMware.DataObjects;
using prileno.vSIT2;
using static CloudAdminAPI.BaseIds;

namespace PlugInVMware.Helper
{
    /// <summary>
    /// Power actions on virtual machines.
    /// </summary>
    public enum EsxActionTypes
    {
        StartVM = 0,
        StopVM = 1,
        PauseVM = 2,
        ResetVM = 3,
        RebootVM = 4,
        ShutdownVM = 5
    }

    /// <summary>
    /// Runs power actions on the machines of synced connections, on the host and with the credentials of their sync folder.
    /// </summary>
    public static class VMwareActionHelper
    {
        /// <summary>
        /// Works through the ids one at a time, and each item opens its own connection; an empty
        /// list does nothing.
        /// </summary>
        public static void EsxStartAction(List<Guid> itemIds, EsxActionTypes action)
        {
            foreach (Guid itemId in itemIds)
            {
                IBaseItem item = DataAccessor.BaseItemGet(itemId);
                var machine = (EsxMachineProperties)SerializerFunctions.GetObjectFromXmlString(typeof(EsxMachineProperties),
                    DataAccessor.PropertiesGet(itemId, item.NodeTypeId, NodeRolePropertyIds.VMware_Connection));
                // A missing machine, sync folder, sync properties or credential id turns each
                // later step into null, so every such case ends at the one credentials check
                // below.
                IBaseItem syncFolder = machine == null ? null : DataAccessor.BaseItemGet(machine.EsxHostId);
                var sync = syncFolder == null ? null : (EsxSyncProperties)SerializerFunctions.GetObjectFromXmlString(typeof(EsxSyncProperties),
                    DataAccessor.PropertiesGet(syncFolder.ItemId, syncFolder.NodeTypeId, NodeRolePropertyIds.VMware_Folder_Sync));
                CredentialsParameter creds = sync == null ? null : StandardItemHelper.GetCredentials(sync.CredId);
                if (creds == null)
                {
                    MessagesAccessor.Messages.AddMessage(null, MessageTypes.Error, Properties.Resources.NoCredsSpecified);
                    // The message does not name the item, and the remaining items are still
                    // processed.
                    continue;
                }

                var ve = new prileno.vVE.VirtualEnvironment();
                ve.ServerAddress = sync.EsxHost;
                // Domain "CORP" and user "admin" give "CORP\admin"; a null or empty domain gives
                // "admin" alone.
                ve.Username = string.IsNullOrEmpty(creds.CredentialsProperties.Domain) ? creds.CredentialsProperties.Username
                    : creds.CredentialsProperties.Domain + "\\" + creds.CredentialsProperties.Username;
                // The stored password goes through vSecureIT2.GetClearTextPassword before the
                // connection is made.
                ve.Password = vSecureIT2.GetClearTextPassword(creds.CredentialsProperties.Password);
                var env = new prileno.vVE.vVM.ESXEnvironment();
                ((prileno.vVE.VEConnector)env).ConnectEnvironment(ve);

                var vm = new prileno.vVE.VirtualMachine();
                vm.Identifier = item.ExternalId;
                vm.Name = item.Text;
                vm.VMVirtualEnvironment = ve;
                // Starts as NotSupported, so an action value with no case below is reported as,
                // for example, "Web01: StopVM NotSupported" if the switch had no such case.
                prileno.vVE.VEFunctionsResult res = prileno.vVE.VEFunctionsResult.NotSupported;
                switch (action)
                {
                    case EsxActionTypes.StartVM:
                        // Powering on needs the host: the external id of the machine's folder.
                        var host = new prileno.vVE.VEHost();
                        host.HostIdentifier = DataAccessor.BaseItemGet(item.ParentItemId).ExternalId;
                        vm.VMHost = host;
                        res = env.StartVM(vm, true);
                        break;
                    case EsxActionTypes.StopVM:
                        res = env.StopVM(vm);
                        break;
                    case EsxActionTypes.PauseVM:
                        res = env.PauseVM(vm);
                        break;
                    case EsxActionTypes.ResetVM:
                        res = env.ResetVM(vm);
                        break;
                    case EsxActionTypes.RebootVM:
                        // RebootVM and ShutdownVM call the guest-system methods, while StopVM and
                        // ResetVM call the machine methods directly.
                        res = env.GuestSystemReboot(vm);
                        break;
                    case EsxActionTypes.ShutdownVM:
                        res = env.GuestSystemShutdown(vm);
                        break;
                }
                // The message joins the item text, the action name and the result, for example
                // "Web01: PauseVM NotSupported".
                if (res != prileno.vVE.VEFunctionsResult.Success)
                    MessagesAccessor.Messages.AddMessage(null, MessageTypes.Error, item.Text + ": " + action + " " + res);
            }
        }
    }
}
