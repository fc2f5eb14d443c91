/*
 * Synchronizes a folder node in the admin tree with the virtual machines found on an ESX or
 * Hyper-V host. StartSyncVMware and StartSyncHyperV check the license, host and credentials, then
 * call SyncVMFolder. On success they stamp LastSync, store the settings as XML on the folder and
 * refresh the tree unless silent. SyncVMFolder connects and builds a SyncParameter tree, either
 * host folders holding VM connections or nested container folders via AddSyncObjectToList. Inside
 * one transaction it passes that tree to CommonSyncHelper.SyncSubObjects and then walks the stored
 * children, writing host properties onto each.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using CloudAdminAPI.Access;
using CloudAdminCommon.Access;
using CloudAdminCommon.DataObjects;
using CloudAdminAPI;
using CloudAdminAPI.Interfaces;
using CloudAdminAPI.DataObjects;
using prileno.vVE;
using CloudAdminCommon.Helper;
using prileno.vVE.vVM;
using CommonHelper.Helper;
using prileno.vSIT2;

namespace PlugInVMware.Helper
{
   public class SyncHelper
   {

      #region StartSync
      /// <summary>
      /// The checks run in a fixed order: license, host, credential id, credential lookup, then
      /// password prompting. The first one that fails shows a message and returns false before any
      /// connection is attempted.
      /// </summary>
      static public bool StartSyncVMware(IWin32Window owner, IBaseItem folderParams, PlugInVMware.DataObjects.EsxSyncProperties props, bool silent)
      {
         // Partial-free licenses may not sync at all; the user gets an information message instead
         // of an error.
         if (CloudAdminCommon.Access.ConfigDataAccessor.License.ProdLicType == CommonHelper.License.ProductType.PartialFree)
         {
            MessagesAccessor.Messages.AddMessage(owner, MessageTypes.Information, CloudAdminResources.Resources.Information, CloudAdminResources.Resources.Sync_Freeware_NotAllowed);
            return false;
         }

         if (string.IsNullOrEmpty(props.EsxHost))
         {
            MessagesAccessor.Messages.AddMessage(owner, MessageTypes.Information, PlugInVMware.Properties.Resources.SyncTitle_NotPossible, PlugInVMware.Properties.Resources.NoEsxHostSpecified);
            return false;
         }

         // An empty Guid means no credential was chosen, so there is nothing to look up.
         if (Guid.Empty.Equals(props.CredId))
         {
            MessagesAccessor.Messages.AddMessage(owner, MessageTypes.Information, PlugInVMware.Properties.Resources.SyncTitle_NotPossible, PlugInVMware.Properties.Resources.NoCredsSpecified);
            return false;
         }

         // The id may not resolve to a stored credential, in which case the result is null and the
         // sync is refused with the same message as a missing id.
         CredentialsParameter creds = StandardItemHelper.GetCredentials(props.CredId);
         if (creds == null)
         {
            MessagesAccessor.Messages.AddMessage(owner, MessageTypes.Information, PlugInVMware.Properties.Resources.SyncTitle_NotPossible, PlugInVMware.Properties.Resources.NoCredsSpecified);
            return false;
         }

         // SyncVMFolder reads the stored password directly and has no way to ask the user, so
         // credentials flagged to always prompt are rejected here.
         if (creds.CredentialsProperties.AlwaysPromptForPassword)
         {
            MessagesAccessor.Messages.AddMessage(owner, MessageTypes.Information, PlugInVMware.Properties.Resources.SyncTitle_NotPossible, PlugInVMware.Properties.Resources.CredsWithPasswordPromptSpecified);
            return false;
         }

         // LastSync is set before serializing, so the stored XML carries the new timestamp. A
         // failed sync leaves both the timestamp and the stored settings untouched.
         if (SyncVMFolder(owner, folderParams, creds, props))
         {
            props.LastSync = DateTime.UtcNow;
            DataAccessor.PropertiesSet(new PropertiesItemData()
            {
               ItemId = folderParams.ItemId,
               PropertiesId = CloudAdminAPI.BaseIds.NodeRolePropertyIds.VMware_Folder_Sync,
               XmlData = CommonHelper.Helper.SerializerFunctions.GetXmlStringForObject(typeof(PlugInVMware.DataObjects.EsxSyncProperties), props)
            });
            // With silent set, the data is still written; only the tree view refresh is skipped.
            if (!silent)
            {
               DesktopAccessor.DesktopInterface.RefreshNodeChilds(folderParams);
            }
            return true;
         }
         return false;
      }

      /// <summary>
      /// Mirrors StartSyncVMware step for step, but checks HyperVHost and stores the settings under
      /// HyperV_Folder_Sync.
      /// </summary>
      static public bool StartSyncHyperV(IWin32Window owner, IBaseItem folderParams, PlugInVMware.DataObjects.HyperVSyncProperties props, bool silent)
      {
         if (CloudAdminCommon.Access.ConfigDataAccessor.License.ProdLicType == CommonHelper.License.ProductType.PartialFree)
         {
            MessagesAccessor.Messages.AddMessage(owner, MessageTypes.Information, CloudAdminResources.Resources.Information, CloudAdminResources.Resources.Sync_Freeware_NotAllowed);
            return false;
         }

         if (string.IsNullOrEmpty(props.HyperVHost))
         {
            MessagesAccessor.Messages.AddMessage(owner, MessageTypes.Information, PlugInVMware.Properties.Resources.SyncTitle_NotPossible, PlugInVMware.Properties.Resources.NoHyperVHostSpecified);
            return false;
         }

         if (Guid.Empty.Equals(props.CredId))
         {
            MessagesAccessor.Messages.AddMessage(owner, MessageTypes.Information, PlugInVMware.Properties.Resources.SyncTitle_NotPossible, PlugInVMware.Properties.Resources.NoCredsSpecified);
            return false;
         }

         CredentialsParameter creds = StandardItemHelper.GetCredentials(props.CredId);
         if (creds == null)
         {
            MessagesAccessor.Messages.AddMessage(owner, MessageTypes.Information, PlugInVMware.Properties.Resources.SyncTitle_NotPossible, PlugInVMware.Properties.Resources.NoCredsSpecified);
            return false;
         }

         if (creds.CredentialsProperties.AlwaysPromptForPassword)
         {
            MessagesAccessor.Messages.AddMessage(owner, MessageTypes.Information, PlugInVMware.Properties.Resources.SyncTitle_NotPossible, PlugInVMware.Properties.Resources.CredsWithPasswordPromptSpecified);
            return false;
         }

         if (SyncVMFolder(owner, folderParams, creds, props))
         {
            props.LastSync = DateTime.UtcNow;
            DataAccessor.PropertiesSet(new PropertiesItemData()
            {
               ItemId = folderParams.ItemId,
               PropertiesId = CloudAdminAPI.BaseIds.NodeRolePropertyIds.HyperV_Folder_Sync,
               XmlData = CommonHelper.Helper.SerializerFunctions.GetXmlStringForObject(typeof(PlugInVMware.DataObjects.HyperVSyncProperties), props)
            });
            if (!silent)
            {
               DesktopAccessor.DesktopInterface.RefreshNodeChilds(folderParams);
            }
            return true;
         }
         return false;
      }
      #endregion

      #region Helper
      /// <summary>
      /// Works in two phases. It first gathers VM data from the host, and any failure there returns
      /// false with nothing written. Only then does it write inside a transaction. props must be
      /// EsxSyncProperties or HyperVSyncProperties. Any other type leaves both vms and tree null
      /// with the default HostAndClusters type, so it ends at the NoValidEsxServer message.
      /// </summary>
      static public bool SyncVMFolder(IWin32Window owner, IBaseItem folderParams, CredentialsParameter creds, object props)
      {
         List<SyncParameter> sourceFolders = new List<SyncParameter>();
         SyncOptions sOptions = new SyncOptions();

         try
         {
            // The wait cursor is reset in the finally block, so it is restored on the early
            // returns inside the try as well.
            Cursor.Current = Cursors.WaitCursor;

            prileno.vVE.VirtualEnvironment ve = new prileno.vVE.VirtualEnvironment();
            ve.DisplayName = folderParams.Text;
            ve.Password = vSecureIT2.GetClearTextPassword(creds.CredentialsProperties.Password);
            // A domain is prefixed in backslash form; Domain "corp" with Username "admin" yields
            // "corp\admin".
            if (!string.IsNullOrEmpty(creds.CredentialsProperties.Domain))
            {
               ve.Username = creds.CredentialsProperties.Domain + "\\" + creds.CredentialsProperties.Username;
            }
            else
            {
               ve.Username = creds.CredentialsProperties.Username;
            }
            Dictionary<string, VirtualMachine> vms = null;
            VEStructureItem tree = null;
            // These defaults only matter when props is neither known type. Hyper-V never
            // overwrites sm, so Hyper-V syncs always use NameName mapping.
            PlugInVMware.DataObjects.SyncType st = PlugInVMware.DataObjects.SyncType.HostAndClusters;
            PlugInVMware.DataObjects.SyncMapping sm = PlugInVMware.DataObjects.SyncMapping.NameName;

            if (props is PlugInVMware.DataObjects.EsxSyncProperties)
            {
               PlugInVMware.DataObjects.EsxSyncProperties eprops = (PlugInVMware.DataObjects.EsxSyncProperties)props;
               ve.ServerAddress = eprops.EsxHost;
               st = eprops.SyncType;
               sOptions.DeleteOption = eprops.DeleteOption;
               sm = eprops.Mapping;
               ESXEnvironment esxEnv = new prileno.vVE.vVM.ESXEnvironment(ve);
               // VMs mode fetches a flat dictionary of machines; every other sync type fetches the
               // VMs-and-templates structure tree instead.
               if (eprops.SyncType == PlugInVMware.DataObjects.SyncType.VMs)
               {
                  vms = esxEnv.GetVirtualMachines();
               }
               else
               {
                  tree = esxEnv.GetVmAndTemplatesView(null, false);
               }
            }
            else if (props is PlugInVMware.DataObjects.HyperVSyncProperties)
            {
               PlugInVMware.DataObjects.HyperVSyncProperties eprops = (PlugInVMware.DataObjects.HyperVSyncProperties)props;
               ve.ServerAddress = eprops.HyperVHost;
               st = eprops.SyncType;
               sOptions.DeleteOption = eprops.DeleteOption;
               prileno.vVE.vMSH.MSHEnvironment msEnv = new prileno.vVE.vMSH.MSHEnvironment(ve);
               // For Hyper-V, only VMs mode loads anything. Any other SyncType leaves tree null
               // and ends at the NoValidEsxServer message below.
               msEnv.ConnectEnvironment4Job(ve);
               if (eprops.SyncType == PlugInVMware.DataObjects.SyncType.VMs)
               {
                  vms = msEnv.GetVirtualMachines(true);
               }
            }

            // Flat mode groups machines into one folder per host, each folder holding one
            // connection per VM.
            if (st == PlugInVMware.DataObjects.SyncType.VMs)
            {
               if (vms == null)
               {
                  MessagesAccessor.Messages.AddMessage(owner, MessageTypes.Information, PlugInVMware.Properties.Resources.NoValidEsxServer);
                  return false;
               }

               foreach (VirtualMachine vm in vms.Values)
               {
                  // Machines whose VMHost is null are skipped entirely and never appear in the
                  // sync.
                  if (vm.VMHost != null)
                  {
                     string hostIdent = vm.VMHost.HostIdentifier;
                     // Hyper-V hosts are keyed by Name rather than HostIdentifier. In that case
                     // the folder's ExternalIdentifier and Name are the same string.
                     if (props is PlugInVMware.DataObjects.HyperVSyncProperties)
                     {
                        hostIdent = vm.VMHost.Name;
                     }
                     // The linear search by identifier ensures each host gets one folder, however
                     // many of its VMs follow.
                     SyncParameter parHost = sourceFolders.Find(cp => cp.ExternalIdentifier == hostIdent);
                     if (parHost == null)
                     {
                        parHost = new SyncParameter();
                        parHost.ExternalIdentifier = hostIdent;
                        parHost.Name = vm.VMHost.Name;
                        parHost.NodeTypeId = CloudAdminAPI.BaseIds.NodeTypeIds.FolderConnections;
                        sourceFolders.Add(parHost);
                     }
                     if (parHost.Childs == null)
                     {
                        parHost.Childs = new List<SyncParameter>();
                     }

                     SyncParameter parVm = new SyncParameter();
                     parVm.Name = vm.Name;
                     parVm.ComputerName = vm.Name;
                     if (!string.IsNullOrEmpty(vm.OSHostName))
                     {
                        parVm.ComputerName = vm.OSHostName;
                     }
                     if (vm.NetworkAdapter != null && vm.NetworkAdapter.Count > 0)
                     {
                        // The first adapter in dictionary enumeration order supplies the MAC and
                        // primary IPv4. Each later adapter only adds its IP_v4, empty or not, to
                        // AdditionalIPv4.
                        bool first = false;
                        foreach (prileno.WinCommonLib.Networking.NetworkAdapter adapter in vm.NetworkAdapter.Values)
                        {
                           if (!first)
                           {
                              parVm.MACAddress = adapter.MACAddress;
                              if (sm == PlugInVMware.DataObjects.SyncMapping.NameIPv4 && !string.IsNullOrEmpty(adapter.IP_v4))
                              {
                                 parVm.ComputerName = adapter.IP_v4;
                              }
                              parVm.IPv4 = adapter.IP_v4;
                              first = true;
                           }
                           else
                           {
                              parVm.AdditionalIPv4.Add(adapter.IP_v4);
                           }
                        }
                     }
                     parVm.ExternalIdentifier = vm.Identifier;
                     parVm.NodeTypeId = CloudAdminAPI.BaseIds.NodeTypeIds.Connection;
                     parVm.Description = vm.Description;
                     parVm.ConsoleIdentifier = vm.ConsoleIdentifier;
                     // HostIdentifier takes the host Name on both platforms, even where the folder
                     // was keyed by HostIdentifier.
                     parVm.HostIdentifier = vm.VMHost.Name;
                     parHost.Childs.Add(parVm);
                  }
               }
            }
            else
            {
               // Tree mode: the structure returned by the host is flattened into sourceFolders by
               // recursion starting at the root with no parent folder.
               if (tree == null)
               {
                  MessagesAccessor.Messages.AddMessage(owner, MessageTypes.Information, PlugInVMware.Properties.Resources.NoValidEsxServer);
                  return false;
               }

               if (tree != null)
               {
                  AddSyncObjectToList(sourceFolders, tree, null, sm);
               }
            }

         }
         catch (Exception e)
         {
            // Connection or gathering errors are reported here; no transaction has been started
            // yet, so nothing needs undoing.
            MessagesAccessor.Messages.AddMessage(owner, MessageTypes.Error, PlugInVMware.Properties.Resources.Sync_Error, e);
            return false;
         }
         finally
         {
            Cursor.Current = Cursors.Default;
         }

         // This flag is set after gathering, for every sync type, just before the options reach
         // SyncSubObjects.
         sOptions.SyncExternalId = true;
         // The transaction covers both the structural sync and the host tagging below. Either both
         // are committed or, when either throws, the transaction is ended with false.
         DataAccessor.StartTransaction();
         try
         {
            // SyncSubObjects fills this map by ref, keyed by stored item id. Only the Hyper-V
            // tagging pass reads it.
            Dictionary<Guid, string> specialParams = new Dictionary<Guid, string>();
            CommonSyncHelper.SyncSubObjects(owner, folderParams, sourceFolders, sOptions, SyncColumns.GetVMSyncColumns(), ref specialParams);

            if (props is PlugInVMware.DataObjects.EsxSyncProperties)
            {
               // Passing the folder as both arguments makes every descendant record the synced
               // folder's id as its host id.
               _AddEsxHostsToConnections(folderParams, folderParams);
            }
            else
            {
               _AddHyperVHostsToConnections(folderParams, folderParams, specialParams);
            }
            DataAccessor.EndTransaction(true);
         }
         catch (Exception e)
         {
            // Ending with false discards both the structural changes and any host properties
            // already written in this pass.
            MessagesAccessor.Messages.AddMessage(owner, MessageTypes.Error, PlugInVMware.Properties.Resources.Sync_Error, e);
            DataAccessor.EndTransaction(false);
            return false;
         }
         return true;
      }

      /// <summary>
      /// Only clusters, data centers, ESX and Hyper-V servers and resource pools become folders. A
      /// node of any other type is dropped here together with its whole subtree. The duplicate
      /// lookup searches only the top-level list, so a nested container is matched only against
      /// top-level ones. New nested containers are appended to the parent's Childs.
      /// </summary>
      static void AddSyncObjectToList(List<SyncParameter> sourceFolders, VEStructureItem child, SyncParameter folderToAdd, PlugInVMware.DataObjects.SyncMapping mapping)
      {
         if (child.MyType == VEStructureTypes.Cluster || child.MyType == VEStructureTypes.DataCenter || child.MyType == VEStructureTypes.EsxServer || child.MyType == VEStructureTypes.HyperVServer || child.MyType == VEStructureTypes.ResourcePool)
         {
            SyncParameter parVmContainer = sourceFolders.Find(cp => cp.ExternalIdentifier == child.Identifier);
            if (parVmContainer == null)
            {
               parVmContainer = new SyncParameter();
               parVmContainer.ExternalIdentifier = child.Identifier;
               parVmContainer.Name = child.Name;
               parVmContainer.NodeTypeId = CloudAdminAPI.BaseIds.NodeTypeIds.FolderConnections;
               if (folderToAdd != null)
               {
                  folderToAdd.Childs.Add(parVmContainer);
               }
               else
               {
                  sourceFolders.Add(parVmContainer);
               }
            }
            // Childs must be non-null before VMs are added and before this folder is passed down
            // as folderToAdd, because the recursive call adds to it without checking.
            if (parVmContainer.Childs == null)
            {
               parVmContainer.Childs = new List<SyncParameter>();
            }
            if (child.VMsAndTemplates != null)
            {
               foreach (VEStructureItem vm in child.VMsAndTemplates.Values)
               {
                  SyncParameter parVm = new SyncParameter();
                  parVm.Name = vm.Name;
                  parVm.ComputerName = vm.Name;
                  parVm.ExternalIdentifier = vm.Identifier;
                  parVm.NodeTypeId = CloudAdminAPI.BaseIds.NodeTypeIds.Connection;
                  // Network data is read only when the node carries a "VirtualMachine" property.
                  // Any failure while casting or reading it is swallowed, and the entry then keeps
                  // its name-based ComputerName and no MAC. Adapter handling and NameIPv4 mapping
                  // follow the same rules as the flat mode above.
                  if (vm.Properties != null && vm.Properties["VirtualMachine"] != null)
                  {
                     try
                     {
                        VirtualMachine vmx = (VirtualMachine)vm.Properties["VirtualMachine"];
                        if (vmx.NetworkAdapter != null && vmx.NetworkAdapter.Count > 0)
                        {
                           bool first = false;
                           foreach (prileno.WinCommonLib.Networking.NetworkAdapter adapter in vmx.NetworkAdapter.Values)
                           {
                              if (!first)
                              {
                                 parVm.MACAddress = adapter.MACAddress;
                                 if (mapping == PlugInVMware.DataObjects.SyncMapping.NameIPv4 && !string.IsNullOrEmpty(adapter.IP_v4))
                                 {
                                    parVm.ComputerName = adapter.IP_v4;
                                 }
                                 parVm.IPv4 = adapter.IP_v4;
                                 first = true;
                              }
                              else
                              {
                                 parVm.AdditionalIPv4.Add(adapter.IP_v4);
                              }
                           }
                        }
                     }
                     catch (Exception) { }
                  }
                  parVmContainer.Childs.Add(parVm);
               }
            }
            // Recursion depth follows the structure tree; each child container is attached under
            // this folder.
            if (child.Childs != null)
            {
               foreach (VEStructureItem childItem in child.Childs.Values)
               {
                  AddSyncObjectToList(sourceFolders, childItem, parVmContainer, mapping);
               }
            }
         }
      }
      
      /// <summary>
      /// Walks the stored children after the sync and writes EsxMachineProperties onto every child,
      /// folders included, pointing to sourceItem. It recurses into each child that is a connection
      /// folder, so the whole subtree is tagged.
      /// </summary>
      static void _AddEsxHostsToConnections(IBaseItem sourceItem, IBaseItem parentItem)
      {
         List<IBaseItem> childs = DataAccessor.BaseItemGetChilds(parentItem.ItemId);
         foreach (IBaseItem child in childs)
         {
            PlugInVMware.DataObjects.EsxMachineProperties avProps = new PlugInVMware.DataObjects.EsxMachineProperties();
            avProps.EsxHostId = sourceItem.ItemId;
            CloudAdminCommon.Access.DataAccessor.PropertiesSet(new PropertiesItemData()
            {
               ItemId = child.ItemId,
               PropertiesId = CloudAdminAPI.BaseIds.NodeRolePropertyIds.VMware_Connection,
               XmlData = CommonHelper.Helper.SerializerFunctions.GetXmlStringForObject(typeof(PlugInVMware.DataObjects.EsxMachineProperties), avProps)
            });
            if (child.NodeTypeId == CloudAdminAPI.BaseIds.NodeTypeIds.FolderConnections)
            {
               _AddEsxHostsToConnections(sourceItem, child);
            }
         }
      }

      /// <summary>
      /// Same walk as the ESX variant, but also copies the per-item console and real-host details
      /// that SyncSubObjects left in specialParams.
      /// </summary>
      static void _AddHyperVHostsToConnections(IBaseItem sourceItem, IBaseItem parentItem, Dictionary<Guid, string> specialParams)
      {
         List<IBaseItem> childs = DataAccessor.BaseItemGetChilds(parentItem.ItemId);
         foreach (IBaseItem child in childs)
         {
            PlugInVMware.DataObjects.HyperVMachineProperties avProps = new PlugInVMware.DataObjects.HyperVMachineProperties();
            avProps.HyperVHostId = sourceItem.ItemId;
            // Values have the form "console|realhost"; "abc|hostA" gives ConsoleIdentifier "abc"
            // and HyperVRealHost "hostA". A value without '|' throws at specs[1] and the exception
            // is swallowed. ConsoleIdentifier keeps its value, HyperVRealHost stays unset, and the
            // properties are still written.
            if(specialParams.ContainsKey(child.ItemId))
            {
               try
               {
                  string[] specs = specialParams[child.ItemId].Split(new char[] { '|' });
                  avProps.ConsoleIdentifier = specs[0];
                  avProps.HyperVRealHost = specs[1];
               }
               catch(Exception) { }
            }
            CloudAdminCommon.Access.DataAccessor.PropertiesSet(new PropertiesItemData()
            {
               ItemId = child.ItemId,
               PropertiesId = CloudAdminAPI.BaseIds.NodeRolePropertyIds.HyperV_Connection,
               XmlData = CommonHelper.Helper.SerializerFunctions.GetXmlStringForObject(typeof(PlugInVMware.DataObjects.HyperVMachineProperties), avProps)
            });
            if (child.NodeTypeId == CloudAdminAPI.BaseIds.NodeTypeIds.FolderConnections)
            {
               _AddHyperVHostsToConnections(sourceItem, child, specialParams);
            }
         }
      }
      #endregion

      #region Helper classes
      /// <summary>
      /// A plain holder pairing a VEHost with its machines keyed by string; it has no behavior of
      /// its own.
      /// </summary>
      public class VMHostStructure
      {
         public VEHost Host;
         public Dictionary<string, VirtualMachine> Machines;
      }
      #endregion
   }
}
