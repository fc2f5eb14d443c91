/*
 * Supplies the connections topic's tab page. It builds context menus for connections, folders,
 * credentials, external apps and the session watcher, and turns their clicks into calls on the
 * static MenuHandler. Each connect handler resets the shared m_ConnectionOptions, sets only the
 * options its menu item stands for, and passes the items behind the click, which are found from
 * the menu's source control. The page also renames, copies, moves and reorders items by writing to
 * StoreManager.StoreProvider, each call wrapped in OpenConnection and CloseConnection, and it
 * offers import, export, backup and restore features matched by their display texts. The first
 * read of TabPageUserControl creates the ConnectionTab that all instances share and wires the
 * managers into MenuHandler, so it has to happen before the handlers that use them.
 */
#region usings
using System;
using System.Windows.Forms;
using System.Xml.Serialization;
using System.Collections.Generic;
using Microsoft.Win32;
using TD.SandDock;
using DevComponents.DotNetBar.Controls;
using TS = System.Windows.Forms;

using prileno.vRDCommonLib;
using prileno.vRDCommonLib.Interfaces;
using prileno.vRDCommonLib.Params;
using prileno.vRDCommonLib.Helper;

using prileno.vCCAPI;
using prileno.vCCAPI.TabPage;
using prileno.vCCAPI.Common;
using prileno.vCCAPI.Resources;
using prileno.vCCAPI.Modules;

using prileno.vCCCommonLib.Controls.ImportExport;
using prileno.vCCCommonLib.ModuleAccess;
using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.Factory.Preferences;
using prileno.vCCCommonLib.Helper;
using prileno.vCCCommonLib.Security;
using prileno.vCCCommonLib.Database;
using prileno.vCCCommonLib.Configuration;

using prileno.vRDControls.Properties;
using prileno.vRDControls.TabPages;
using prileno.vRDControls.DockControls;

using prileno.vSIT2;
using prileno.WinCommonLibC.MultiMonLib;
#endregion

namespace prileno.vRDControls.TabPages
{
  /// <summary>
  /// Each instance serves the tree item held in m_TabPageData. The static managers and the tab
  /// control are shared by every instance, while the menu items and the connection options belong
  /// to one instance.
  /// </summary>
  public class Connection : ITabPageDataItem, ITabPageBase, ITabPageExport, ITabPageExportExtensions, ITabPageImport, ITabPageImportExtensions, ITabPageCopy, ITabPageMove, ITabPageExtentContextMenu, ITabPageDoubleClick, ITabPageHelpTopic, IDesktopWndProc, ITabPageSetFocus, IDisposable
  {
    #region private class members
    /// <summary>
    /// This is shared by every instance. Its opening and closing events update the menu items of
    /// each instance that has built a menu and so subscribed.
    /// </summary>
    private static ConnectionManager m_ConnectionManager = new ConnectionManager();
    private static ExtAppManager m_ExtAppManager = new ExtAppManager();
    /// <summary>
    /// This is created on the first read of TabPageUserControl and stays null until then. _WndProc
    /// and HelpTopicId check for that null.
    /// </summary>
    private static ConnectionTab m_ConnectionUserControl;
    private ITabPageData m_TabPageData;

    /// <summary>
    /// These are the top-level items of the last menu this instance built, and ConnectionOpening
    /// and ConnectionClosing change their Enabled state. The list is null until the first menu is
    /// built, and that null is also the signal to subscribe to the manager's events.
    /// </summary>
    private List<TS.ToolStripMenuItem> m_MenuItems;
    private static bool m_DoCrashCheck = true;
    /// <summary>
    /// When it ticks, m_CrashCheckTimer_Tick runs and stops the timer first.
    /// </summary>
    private static Timer m_CrashCheckTimer;
    /// <summary>
    /// Holds 16-pixel, 32-bit images loaded in the constructor. Their positions are the
    /// ConnectionImageTypes values.
    /// </summary>
    private ImageList m_CachedImages;
    #endregion

    #region private enums
    /// <summary>
    /// Each value is the index of an image in m_CachedImages, so the order must match the Add calls
    /// in the constructor. For example, DISCONNECT is 8, the ninth image added, and Folder is 13,
    /// the last.
    /// </summary>
    enum ConnectionImageTypes
    {
      Fullscreen = 0,
      RDP = 1,
      ICA = 2,
      VNC = 3,
      SSH = 4,
      TELNET = 5,
      HTTP = 6,
      EXTAPP = 7,
      DISCONNECT = 8,
      RECONNECT = 9,
      Administration = 10,
      PrivateCred = 11,
      PublicCred = 12,
      Folder = 13
    }

    /// <summary>
    /// Each power menu handler maps its item to one of these actions, and the switch in
    /// EsxStartAction runs the matching call on the environment.
    /// </summary>
    enum EsxActionTypes
    {
      StartVM = 0,
      StopVM = 1,
      PauseVM = 2,
      ResetVM = 3,
      RebootVM = 4,
      ShutdownVM = 5
    }
    #endregion

    #region private functions
    /// <summary>
    /// Every connect handler calls this first, so an option from an earlier menu action is never
    /// carried into the next one on the shared m_ConnectionOptions.
    /// </summary>
    private void ResetConnectionOptions()
    {
      m_ConnectionOptions.SetCreds = false;
      m_ConnectionOptions.SetMonitor = false;
      m_ConnectionOptions.SetPlace = false;
      m_ConnectionOptions.SetProtocol = false;
      m_ConnectionOptions.SetConsole = false;
      m_ConnectionOptions.CredId = -1;
    }
    #endregion

    #region private member class variables
    /// <summary>
    /// One options object is reused by every connect handler of this instance, and
    /// ResetConnectionOptions clears its Set flags before each use. MenuHandler receives this same
    /// object every time.
    /// </summary>
    ConnectionOptions m_ConnectionOptions = new ConnectionOptions();
    /// <summary>
    /// Holds the context menu's source control. item_DropDownOpening records it when a submenu
    /// opens, and it is read when an item inside that submenu is clicked.
    /// </summary>
    private object m_LastSourceControl = null;
    /// <summary>
    /// Holds the control that the last action's items came from. It is set when items are gathered
    /// from a context menu or a tree view, and GetRelatedTreeNodeItemsForProperties uses it to
    /// decide which items the properties dialog can page through.
    /// </summary>
    private object m_LastUsedSourceControl = null;
    #endregion

    #region member class constructor
    /// <summary>
    /// Fills the image list in ConnectionImageTypes order. Some icons are loaded as Icon objects
    /// and converted to bitmaps, while the others already come as 16-pixel images.
    /// </summary>
    public Connection()
    {
      m_CachedImages = new ImageList();
      m_CachedImages.ImageSize = new System.Drawing.Size(16, 16);
      m_CachedImages.ColorDepth = ColorDepth.Depth32Bit;
      m_CachedImages.Images.Add(ModuleAccessor.GetIconFromModule(ModuleTypes.RemoteDesktop, "prileno.vRDResources.Icons.window.ico").ToBitmap());
      m_CachedImages.Images.Add(ModuleAccessor.GetImage16FromModule(ModuleTypes.RemoteDesktop, "prileno.vRDResources.Icons.rdp.ico"));
      m_CachedImages.Images.Add(ModuleAccessor.GetImage16FromModule(ModuleTypes.RemoteDesktop, "prileno.vRDResources.Icons.ica.ico"));
      m_CachedImages.Images.Add(ModuleAccessor.GetImage16FromModule(ModuleTypes.RemoteDesktop, "prileno.vRDResources.Icons.vnc.ico"));
      m_CachedImages.Images.Add(ModuleAccessor.GetImage16FromModule(ModuleTypes.RemoteDesktop, "prileno.vRDResources.Icons.ssh.ico"));
      m_CachedImages.Images.Add(ModuleAccessor.GetImage16FromModule(ModuleTypes.RemoteDesktop, "prileno.vRDResources.Icons.telnet.ico"));
      m_CachedImages.Images.Add(ModuleAccessor.GetImage16FromModule(ModuleTypes.RemoteDesktop, "prileno.vRDResources.Icons.http.ico"));
      m_CachedImages.Images.Add(ModuleAccessor.GetImage16FromModule(ModuleTypes.RemoteDesktop, "prileno.vRDResources.Icons.application.ico"));
      m_CachedImages.Images.Add(ModuleAccessor.GetIconFromModule(ModuleTypes.RemoteDesktop, "prileno.vRDResources.Icons.navigate_cross.ico").ToBitmap());
      m_CachedImages.Images.Add(ModuleAccessor.GetIconFromModule(ModuleTypes.RemoteDesktop, "prileno.vRDResources.Icons.replace2.ico").ToBitmap());
      m_CachedImages.Images.Add(ModuleAccessor.GetIconFromModule(ModuleTypes.RemoteDesktop, "prileno.vRDResources.Icons.user_monitor.ico").ToBitmap());
      m_CachedImages.Images.Add(ModuleAccessor.GetIconFromModule(ModuleTypes.RemoteDesktop, "prileno.vRDResources.Icons.id_card2.ico").ToBitmap());
      m_CachedImages.Images.Add(ModuleAccessor.GetIconFromModule(ModuleTypes.RemoteDesktop, "prileno.vRDResources.Icons.id_card.ico").ToBitmap());
      m_CachedImages.Images.Add(ModuleAccessor.GetIconFromModule(ModuleTypes.RemoteDesktop, "prileno.vRDResources.Icons.folder.ico").ToBitmap());
    }
    #endregion

    #region private functions
    /// <summary>
    /// This collects the tree items behind a menu action. From the search grid it takes selected
    /// rows bound to FindItem. From a tree view it takes the selected nodes of the owning
    /// ITopicTreeView. Any other source gives an empty list.
    /// </summary>
    private List<ITreeNodeItem> GetRelatedTreeNodeItemsFromSourceControl(Object source)
    {
      // The result is empty, never null, when the source is none of the known kinds.
      List<ITreeNodeItem> items = new List<ITreeNodeItem>();

      if (source is DataGridViewX)
      {
        DataGridViewX grid = (DataGridViewX)source;

        foreach (DataGridViewRow row in grid.SelectedRows)
        {
          // Rows bound to anything other than FindItem are skipped.
          if (row.DataBoundItem is FindItem)
          {
            items.Add(((FindItem)row.DataBoundItem).TreeNodeItem);
          }
        }
      }
      else
        if (source is TreeView)
        {
          TreeView tree = (TreeView)source;

          // The raw TreeView sits inside an ITopicTreeView, which is the control that knows the
          // multi-selection.
          if (tree.Parent is ITopicTreeView)
          {
            ITopicTreeView treeView = (ITopicTreeView)tree.Parent;
            m_LastUsedSourceControl = treeView;
            foreach (TreeNode node in treeView.GetSelectedTreeNodes())
            {
              items.Add((ITreeNodeItem)node.Tag);
            }
          }
        }
        else
          if (source is ITopicTreeView)
          {
            // Here the ITopicTreeView itself also becomes the last used source.
            m_LastUsedSourceControl = source;
            foreach (TreeNode node in ((ITopicTreeView)source).GetSelectedTreeNodes())
            {
              items.Add((ITreeNodeItem)node.Tag);
            }
          }

      return items;
    }

    private List<ITreeNodeItem> GetRelatedTreeNodeItemsForMenuAction(Object sender)
    {
      if (sender is TS.ToolStripItem)
      {
        Object owner = ((TS.ToolStripItem)sender).Owner;

        if (owner is TS.ContextMenuStrip)
        {
          // A click in the top level of a context menu reads the source control straight from the
          // menu.
          Object source = ((TS.ContextMenuStrip)owner).SourceControl;

          // The menu may have no source control. In that case the main tree view is used.
          if (source == null)
          {
            source = TabPageData.DetailFormObject.TreeViewControl;
          }

          m_LastUsedSourceControl = source;

          return GetRelatedTreeNodeItemsFromSourceControl(source);
        }
        else
          if (owner is TS.ToolStripDropDownMenu)
          {
            // The owner of a submenu item is the drop-down, not the context menu. The source
            // control that item_DropDownOpening saved is used instead.
            return GetRelatedTreeNodeItemsFromSourceControl(m_LastSourceControl);
          }
      }

      // This returns null for a sender that is not a menu item, or for an owner of another kind.
      return null;
    }
    #endregion

    #region private functions
    /// <summary>
    /// With double-click-connect enabled, the plain Connect item behaves like a double click and
    /// connects or opens. Otherwise it connects with default options.
    /// </summary>
    private void ConnectToServer(System.Object sender, System.EventArgs e)
    {
      // The options are reset even on the connect-or-open path, which does not pass them on.
      ResetConnectionOptions();

      if (ProfileData.GetValueAsBoolean(ProfileKeys.Default_Double_Click_Connect))
      {
        MenuHandler.OnConnectOrOpen(GetRelatedTreeNodeItemsForMenuAction(sender));
      }
      else
      {
        // With every Set flag false, the options ask for no overrides, so the item's own settings
        // apply.
        MenuHandler.OnConnectToServer(GetRelatedTreeNodeItemsForMenuAction(sender), m_ConnectionOptions);
      }
    }

    private void ConnectToConsole(System.Object sender, System.EventArgs e)
    {
      ResetConnectionOptions();
      // Console is set together with its Set flag. Every handler here pairs a flag with its value
      // in this way, because a value without its flag is not an override.
      m_ConnectionOptions.SetConsole = true;
      m_ConnectionOptions.Console = true;
      MenuHandler.OnConnectToServer(GetRelatedTreeNodeItemsForMenuAction(sender), m_ConnectionOptions);
    }

    private void ConnectInFullScreen(System.Object sender, System.EventArgs e)
    {
      ResetConnectionOptions();
      m_ConnectionOptions.SetPlace = true;
      // Only the place is overridden; the protocol, credentials and monitor come from the
      // connection itself.
      m_ConnectionOptions.Place = ConnectionPlace.Fullscreen;
      MenuHandler.OnConnectToServer(GetRelatedTreeNodeItemsForMenuAction(sender), m_ConnectionOptions);
    }

    private void ConnectSpanned(System.Object sender, System.EventArgs e)
    {
      ResetConnectionOptions();
      m_ConnectionOptions.SetPlace = true;
      // Spanned uses the separate-window place plus the special monitor value below.
      m_ConnectionOptions.Place = ConnectionPlace.Separate;
      m_ConnectionOptions.SetMonitor = true;
      // Monitor -2 is the value this code passes for a spanned connection, which uses a separate
      // window across monitors.
      m_ConnectionOptions.Monitor = -2;
      MenuHandler.OnConnectToServer(GetRelatedTreeNodeItemsForMenuAction(sender), m_ConnectionOptions);
    }

    private void ConnectInSeparateWindow(System.Object sender, System.EventArgs e)
    {
      ResetConnectionOptions();
      m_ConnectionOptions.SetPlace = true;
      m_ConnectionOptions.Place = ConnectionPlace.Separate;
      // Unlike ConnectOnMonitorInSeparateWindow, no monitor is forced here.
      MenuHandler.OnConnectToServer(GetRelatedTreeNodeItemsForMenuAction(sender), m_ConnectionOptions);
    }

    private void ConnectOnMonitorInFullscreen(System.Object sender, System.EventArgs e)
    {
      ResetConnectionOptions();
      m_ConnectionOptions.SetPlace = true;
      m_ConnectionOptions.Place = ConnectionPlace.Fullscreen;
      m_ConnectionOptions.SetMonitor = true;
      // The menu item's Tag holds the zero-based screen index, which was set when the monitor
      // submenu was built.
      m_ConnectionOptions.Monitor = (int)((TS.ToolStripMenuItem)sender).Tag;
      MenuHandler.OnConnectToServer(GetRelatedTreeNodeItemsForMenuAction(sender), m_ConnectionOptions);
    }

    private void ConnectOnMonitorInSeparateWindow(System.Object sender, System.EventArgs e)
    {
      ResetConnectionOptions();
      m_ConnectionOptions.SetPlace = true;
      m_ConnectionOptions.Place = ConnectionPlace.Separate;
      m_ConnectionOptions.SetMonitor = true;
      m_ConnectionOptions.Monitor = (int)((TS.ToolStripMenuItem)sender).Tag;
      MenuHandler.OnConnectToServer(GetRelatedTreeNodeItemsForMenuAction(sender), m_ConnectionOptions);
    }

    private void ConnectInTabView(System.Object sender, System.EventArgs e)
    {
      ResetConnectionOptions();
      m_ConnectionOptions.SetPlace = true;
      m_ConnectionOptions.Place = ConnectionPlace.TabView;
      MenuHandler.OnConnectToServer(GetRelatedTreeNodeItemsForMenuAction(sender), m_ConnectionOptions);
    }

    /// <summary>
    /// This opens the items' management URL in the default browser and does not touch
    /// m_ConnectionOptions.
    /// </summary>
    private void ConnectToMgmtBoard(System.Object sender, System.EventArgs e)
    {
      MenuHandler.OnOpenUrlInDefaultBrowser(GetRelatedTreeNodeItemsForMenuAction(sender));
    }

    private void ConnectViaRDP(System.Object sender, System.EventArgs e)
    {
      ResetConnectionOptions();
      m_ConnectionOptions.SetProtocol = true;
      m_ConnectionOptions.Protocol = ConnectionProtocol.RDP;
      MenuHandler.OnConnectToServer(GetRelatedTreeNodeItemsForMenuAction(sender), m_ConnectionOptions);
    }

    private void ConnectViaICA(System.Object sender, System.EventArgs e)
    {
      ResetConnectionOptions();
      m_ConnectionOptions.SetProtocol = true;
      m_ConnectionOptions.Protocol = ConnectionProtocol.ICA;
      MenuHandler.OnConnectToServer(GetRelatedTreeNodeItemsForMenuAction(sender), m_ConnectionOptions);
    }

    private void ConnectViaVNC(System.Object sender, System.EventArgs e)
    {
      ResetConnectionOptions();
      m_ConnectionOptions.SetProtocol = true;
      m_ConnectionOptions.Protocol = ConnectionProtocol.VNC;
      MenuHandler.OnConnectToServer(GetRelatedTreeNodeItemsForMenuAction(sender), m_ConnectionOptions);
    }

    private void ConnectViaSSH(System.Object sender, System.EventArgs e)
    {
      ResetConnectionOptions();
      m_ConnectionOptions.SetProtocol = true;
      m_ConnectionOptions.Protocol = ConnectionProtocol.SSH;
      MenuHandler.OnConnectToServer(GetRelatedTreeNodeItemsForMenuAction(sender), m_ConnectionOptions);
    }

    private void ConnectViaTelnet(System.Object sender, System.EventArgs e)
    {
      ResetConnectionOptions();
      m_ConnectionOptions.SetProtocol = true;
      m_ConnectionOptions.Protocol = ConnectionProtocol.TELNET;
      MenuHandler.OnConnectToServer(GetRelatedTreeNodeItemsForMenuAction(sender), m_ConnectionOptions);
    }

    private void ConnectViaHTTP(System.Object sender, System.EventArgs e)
    {
      ResetConnectionOptions();
      m_ConnectionOptions.SetProtocol = true;
      m_ConnectionOptions.Protocol = ConnectionProtocol.HTTP;
      MenuHandler.OnConnectToServer(GetRelatedTreeNodeItemsForMenuAction(sender), m_ConnectionOptions);
    }

    private void ConnectViaExtApp(System.Object sender, System.EventArgs e)
    {
      ResetConnectionOptions();
      m_ConnectionOptions.SetProtocol = true;
      // ExtApp as a protocol goes through the normal connect path, unlike the start-app items,
      // which go to OnStartExtApp.
      m_ConnectionOptions.Protocol = ConnectionProtocol.ExtApp;
      MenuHandler.OnConnectToServer(GetRelatedTreeNodeItemsForMenuAction(sender), m_ConnectionOptions);
    }

    private void ConnectAs(System.Object sender, System.EventArgs e)
    {
      ResetConnectionOptions();
      m_ConnectionOptions.SetCreds = true;
      // The Tag is a credential id. It is either a stored credential's item id set by
      // CreateCredsContextMenu, or 0 from the no-credentials item.
      m_ConnectionOptions.CredId = (int)((TS.ToolStripMenuItem)sender).Tag;
      MenuHandler.OnConnectToServer(GetRelatedTreeNodeItemsForMenuAction(sender), m_ConnectionOptions);
    }

    private void StartAs(System.Object sender, System.EventArgs e)
    {
      // Starts the selected apps with their arguments as the user of the credential id held in the
      // Tag.
      MenuHandler.OnStartExtApp(GetRelatedTreeNodeItemsForMenuAction(sender), false, (int)((TS.ToolStripMenuItem)sender).Tag);
    }

    private void DisconnectFromServer(System.Object sender, System.EventArgs e)
    {
      MenuHandler.OnDisconnectFromServer(GetRelatedTreeNodeItemsForMenuAction(sender));
    }

    private void Reconnect(System.Object sender, System.EventArgs e)
    {
      MenuHandler.OnReconnect(GetRelatedTreeNodeItemsForMenuAction(sender));
    }

    private void RestartServer(System.Object sender, System.EventArgs e)
    {
      // The third argument is false for these single-item actions and true in RestartAll and
      // ShutdownAll. The fourth argument is true for restart and false for shutdown.
      MenuHandler.OnShutdownOrRestartServer(GetRelatedTreeNodeItemsForMenuAction(sender), (List<int>)null, false, true);
    }

    private void ShutdownServer(System.Object sender, System.EventArgs e)
    {
      MenuHandler.OnShutdownOrRestartServer(GetRelatedTreeNodeItemsForMenuAction(sender), (List<int>)null, false, false);
    }

    private void RestartServerLinux(System.Object sender, System.EventArgs e)
    {
      // Linux hosts follow the same pattern through a separate handler, with the same flag
      // meanings.
      MenuHandler.OnShutdownOrRestartServerLinux(GetRelatedTreeNodeItemsForMenuAction(sender), null, false, true);
    }

    private void ShutdownServerLinux(System.Object sender, System.EventArgs e)
    {
      MenuHandler.OnShutdownOrRestartServerLinux(GetRelatedTreeNodeItemsForMenuAction(sender), null, false, false);
    }
    
    private void WakeOnLan(System.Object sender, System.EventArgs e)
    {
      MenuHandler.OnWakeOnLan(GetRelatedTreeNodeItemsForMenuAction(sender));
    }

    private vVE.VirtualEnvironment GetVirtualEnvironment(ESXConsoleParam param)
    {
      // The method returns null after a warning when the credentials are missing or prompt for a
      // password, so callers must check for null.
      prileno.vVE.VirtualEnvironment env = new prileno.vVE.VirtualEnvironment();
      StoreManager.StoreProvider.OpenConnection();
      // The credentials are the ones named by the synced folder's settings, not by the connection.
      CredentialsParams creds = StoreManager.StoreProvider.GetCredentials(param.SyncParams.CredId);
      StoreManager.StoreProvider.CloseConnection();

      // The ESX login cannot prompt, so credentials that are missing or set to ask for a password
      // abort the action with a warning.
      if ((creds == null) || (creds.PasswordPrompt))
      {
        MessageHandler.ShowMessage(Resources.EsxConsoleControl_Message_NoValidCreds, MessageTypes.Warning);
        return null;
      }

      env.ServerAddress = param.SyncParams.Source;

      if (String.IsNullOrEmpty(creds.Domain))
      {
        env.Username = creds.UserName;
      }
      else
      {
        env.Username = creds.Domain + @"\" + creds.UserName;
      }
      // The password is decrypted from its stored form and set on env as clear text.
      env.Password = vSecureIT2.GetClearTextPassword(creds.Password);
      

      return env;
    }

    private prileno.vVE.VirtualMachine GetVirtualMachine(ESXConsoleParam param, prileno.vVE.VirtualEnvironment env)
    {
      prileno.vVE.VirtualMachine vm = new prileno.vVE.VirtualMachine();
      // The machine is identified by the connection's external identifier, and its name is the
      // connection name.
      vm.Identifier = param.ConnectionParams.GeneralParams.ExternalIdent;
      vm.Name = param.ConnectionParams.GeneralParams.ConnectionName;
      vm.VMVirtualEnvironment = env;
      return vm;
    }

    /// <summary>
    /// Returns the localized action name for the confirmation prompt. ResetVM has no case here, so
    /// it falls to the default and the prompt gets an empty name.
    /// </summary>
    private string GetEsxActionText(EsxActionTypes action)
    {
      switch (action)
      {
        case EsxActionTypes.PauseVM:
          return Resources.EsxConsoleControl_ToolStripItem_Suspend;
        case EsxActionTypes.RebootVM:
          return Resources.Connection_MenuExtension_ESXReboot;
        case EsxActionTypes.ShutdownVM:
          return Resources.Connection_MenuExtension_ESXShutdown;
        case EsxActionTypes.StartVM:
          return Resources.EsxConsoleControl_ToolStripItem_PowerOn;
        case EsxActionTypes.StopVM:
          return Resources.EsxConsoleControl_ToolStripItem_PowerOff;
        default:
          return String.Empty;
      }
    }

    private void EsxStartAction(ESXConsoleParam param, EsxActionTypes action)
    {
      // Every power action first asks for a Yes/No confirmation. Any answer other than Yes cancels
      // it.
      if (MessageBox.Show(String.Format(Resources.EsxAction_AreYouSure, GetEsxActionText(action)), ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.ProductName), MessageBoxButtons.YesNo, MessageBoxIcon.Question) != DialogResult.Yes)
      {
        return;
      }
      
      // The environment is connected only after the confirmation and the credentials check have
      // both passed.
      prileno.vVE.vVM.ESXEnvironment env = new prileno.vVE.vVM.ESXEnvironment();

      prileno.vVE.VirtualEnvironment vEnv = GetVirtualEnvironment(param);

      if (vEnv == null)
      {
        return;
      }

      ((prileno.vVE.VEConnector)env).ConnectEnvironment(vEnv);


      // The machine is linked to the same environment that was just connected.
      prileno.vVE.VirtualMachine vm = GetVirtualMachine(param, vEnv);
      // The result defaults to NotSupported, so an action with no case in the switch ends in the
      // failure message.
      prileno.vVE.VEFunctionsResult res = prileno.vVE.VEFunctionsResult.NotSupported;
      switch (action)
      {
        case EsxActionTypes.PauseVM:
          res = env.PauseVM(vm);
          break;
        case EsxActionTypes.ResetVM:
          res = env.ResetVM(vm);
          break;
        case EsxActionTypes.RebootVM:
          res = env.GuestSystemReboot(vm);
          break;
        case EsxActionTypes.ShutdownVM:
          res = env.GuestSystemShutdown(vm);
          break;
        case EsxActionTypes.StartVM:
          StoreManager.StoreProvider.OpenConnection();
          // Powering on also needs the host, which is the external identifier of the VM's parent
          // folder.
          FolderParams folder = StoreManager.StoreProvider.GetFolder(param.TreeNodeItem.ParentId);
          StoreManager.StoreProvider.CloseConnection();
          // The host is given only its identifier, which comes from the parent folder's external
          // identifier. Only StartVM sets a host.
          prileno.vVE.VEHost host = new prileno.vVE.VEHost();
          host.HostIdentifier = folder.ExternalIdent;
          vm.VMHost = host;
          res = env.StartVM(vm, true);
          break;
        case EsxActionTypes.StopVM:
          res = env.StopVM(vm);
          break;
      }

      // Any result other than Success, including the default NotSupported, shows an error with the
      // result's name.
      if (res != prileno.vVE.VEFunctionsResult.Success)
      {
        MessageHandler.ShowMessage(String.Format(Resources.EsxActionFailed,res.ToString()), MessageTypes.Error);
      }      
    }

    private void ESXPowerOn(System.Object sender, System.EventArgs e)
    {
      // The Tag carries the ESXConsoleParam built with the menu, and all items of that submenu
      // share the same object.
      EsxStartAction((ESXConsoleParam)((TS.ToolStripMenuItem)sender).Tag,EsxActionTypes.StartVM);
    }

    private void ESXPowerOff(System.Object sender, System.EventArgs e)
    {
      EsxStartAction((ESXConsoleParam)((TS.ToolStripMenuItem)sender).Tag, EsxActionTypes.StopVM);
    }

    private void ESXPowerSuspend(System.Object sender, System.EventArgs e)
    {
      EsxStartAction((ESXConsoleParam)((TS.ToolStripMenuItem)sender).Tag, EsxActionTypes.PauseVM);
    }

    private void ESXReset(System.Object sender, System.EventArgs e)
    {
      EsxStartAction((ESXConsoleParam)((TS.ToolStripMenuItem)sender).Tag, EsxActionTypes.ResetVM);
    }

    private void ESXGuestSystemReboot(System.Object sender, System.EventArgs e)
    {
      EsxStartAction((ESXConsoleParam)((TS.ToolStripMenuItem)sender).Tag, EsxActionTypes.RebootVM);
    }

    private void ESXGuestSystemShutdown(System.Object sender, System.EventArgs e)
    {
      EsxStartAction((ESXConsoleParam)((TS.ToolStripMenuItem)sender).Tag, EsxActionTypes.ShutdownVM);
    }

    private void ESXConsole(System.Object sender, System.EventArgs e)
    {
      // Opens a console document in the shared tab control, which TabPageUserControl must already
      // have created.
      m_ConnectionUserControl.AddNewEsxConsole((ESXConsoleParam)((TS.ToolStripMenuItem)sender).Tag);
    }

    private void RefreshSessions(System.Object sender, System.EventArgs e)
    {
      // Refreshes the sessions of the items behind the action only; RefreshSessionsAll takes no
      // items.
      MenuHandler.OnRefreshSessions(GetRelatedTreeNodeItemsForMenuAction(sender));
    }


    private void MoveUp(System.Object sender, System.EventArgs e)
    {
      try
      {
        // Only these seven item types can be moved. Roots and the session watcher are left alone.
        if ((ObjectTypes)(TabPageData.TreeNodeItem).ObjectType == ObjectTypes.Connection ||
          (ObjectTypes)(TabPageData.TreeNodeItem).ObjectType == ObjectTypes.ExternalApp ||
          (ObjectTypes)(TabPageData.TreeNodeItem).ObjectType == ObjectTypes.Credentials ||
          (ObjectTypes)(TabPageData.TreeNodeItem).ObjectType == ObjectTypes.PublicCredentials ||
          (ObjectTypes)(TabPageData.TreeNodeItem).ObjectType == ObjectTypes.Folder ||
          (ObjectTypes)(TabPageData.TreeNodeItem).ObjectType == ObjectTypes.CredentialsFolder ||
          (ObjectTypes)(TabPageData.TreeNodeItem).ObjectType == ObjectTypes.ExternalAppFolder)
        {
          // MoveNodesActive stays set while nodes are removed and reinserted. The finally block
          // always clears it, even on the early return.
          TabPageData.DetailFormObject.TreeViewControl.MoveNodesActive = true;
          // An item without a parent makes the next line throw, and the catch block then shows the
          // error.
          TreeNodeItem parentTreeNodeItem = ((TreeNodeItem)(TabPageData.TreeNodeItem)).ParentTreeNodeItem;

          TreeNode parentNode = parentTreeNodeItem.TreeNode;
          TreeNodeItem moveTreeNodeItem = ((TreeNodeItem)(TabPageData.TreeNodeItem));
          TreeNode moveNode = ((TreeNodeItem)(TabPageData.TreeNodeItem)).TreeNode;

          // The id is kept because the moved node is selected again by id at the end.
          int moveId = moveTreeNodeItem.Id;

          int origMoveIndex = 0;
          // Searches the siblings by reference for the selected item.
          for (int i = 0; i < parentTreeNodeItem.ChildTreeNodeItems.Count; i++)
          {
            if ((TreeNodeItem)(TabPageData.TreeNodeItem) == parentTreeNodeItem.ChildTreeNodeItems[i])
            {
              origMoveIndex = i;
              break;
            }

          }

          // The index is 0 when the item is first, or when it was not found. Either way no move
          // happens.
          if (origMoveIndex > 0)
          {
            // An item swaps only with a neighbour of the same object type. A connection therefore
            // never jumps across a folder among mixed children.
            if (parentTreeNodeItem.ChildTreeNodeItems[origMoveIndex - 1].ObjectType != parentTreeNodeItem.ChildTreeNodeItems[origMoveIndex].ObjectType)
            {
              return;
            }

            // This is the upper neighbour whose stored order number is swapped with this item's.
            int relationId = parentTreeNodeItem.ChildTreeNodeItems[origMoveIndex - 1].Id;

            // The item model and the TreeView nodes are reordered with the same indices. This
            // relies on ChildTreeNodeItems and parentNode.Nodes being in the same order.
            parentTreeNodeItem.ChildTreeNodeItems.RemoveAt(origMoveIndex);
            // Removing first shifts the later items, so inserting at origMoveIndex - 1 lands just
            // before the old neighbour. With A, B, C and C at 2, removing C gives A, B, and
            // inserting at 1 gives A, C, B.
            parentTreeNodeItem.ChildTreeNodeItems.Insert(origMoveIndex - 1, moveTreeNodeItem);

            parentNode.Nodes.RemoveAt(origMoveIndex);
            parentNode.Nodes.Insert(origMoveIndex - 1, moveNode);


            // The stored order numbers of the two neighbours are swapped. For example, if the
            // order numbers are 5 and 4, the moved item gets 4 and the neighbour gets 5. The two
            // values must be read before either write.
            StoreManager.StoreProvider.OpenConnection();
            int moveOrderIndex = StoreManager.StoreProvider.GetItemOrderNum(moveId, moveTreeNodeItem.ObjectType);
            StoreManager.StoreProvider.CloseConnection();

            StoreManager.StoreProvider.OpenConnection();
            int relationOrderIndex = StoreManager.StoreProvider.GetItemOrderNum(relationId, moveTreeNodeItem.ObjectType);
            StoreManager.StoreProvider.CloseConnection();

            StoreManager.StoreProvider.OpenConnection();
            StoreManager.StoreProvider.SetIndexTableOrderNum(moveId, relationOrderIndex, moveTreeNodeItem.ObjectType);
            StoreManager.StoreProvider.CloseConnection();

            StoreManager.StoreProvider.OpenConnection();
            StoreManager.StoreProvider.SetIndexTableOrderNum(relationId, moveOrderIndex, moveTreeNodeItem.ObjectType);
            StoreManager.StoreProvider.CloseConnection();

            // Selecting by id again restores the selection after the node was removed and
            // reinserted.
            TabPageData.DetailFormObject.TreeViewControl.SelectTreeNodeItem(moveId);
          }
        }
      }
      catch (Exception ex)
      {
        // The message text is fixed English, not a resource string.
        MessageHandler.ShowMessage("Error moving item in treeview up", MessageTypes.Error, ex, true);
      }
      finally
      {
        TabPageData.DetailFormObject.TreeViewControl.MoveNodesActive = false;
      }
    }

    private void MoveDown(System.Object sender, System.EventArgs e)
    {
      try
      {
        if ((ObjectTypes)(TabPageData.TreeNodeItem).ObjectType == ObjectTypes.Connection ||
          (ObjectTypes)(TabPageData.TreeNodeItem).ObjectType == ObjectTypes.ExternalApp ||
          (ObjectTypes)(TabPageData.TreeNodeItem).ObjectType == ObjectTypes.Credentials ||
          (ObjectTypes)(TabPageData.TreeNodeItem).ObjectType == ObjectTypes.PublicCredentials ||
          (ObjectTypes)(TabPageData.TreeNodeItem).ObjectType == ObjectTypes.Folder ||
          (ObjectTypes)(TabPageData.TreeNodeItem).ObjectType == ObjectTypes.CredentialsFolder ||
          (ObjectTypes)(TabPageData.TreeNodeItem).ObjectType == ObjectTypes.ExternalAppFolder)
        {
          // These are the same steps as MoveUp, mirrored toward the end of the list.
          TabPageData.DetailFormObject.TreeViewControl.MoveNodesActive = true;
          TreeNodeItem parentTreeNodeItem = ((TreeNodeItem)(TabPageData.TreeNodeItem)).ParentTreeNodeItem;

          TreeNode parentNode = parentTreeNodeItem.TreeNode;
          TreeNodeItem moveTreeNodeItem = ((TreeNodeItem)(TabPageData.TreeNodeItem));
          TreeNode moveNode = ((TreeNodeItem)(TabPageData.TreeNodeItem)).TreeNode;

          int moveId = moveTreeNodeItem.Id;

          // The start value equals Count, so an item that is not found fails the bounds check
          // below and is left alone.
          int origMoveIndex = parentTreeNodeItem.ChildTreeNodeItems.Count;
          for (int i = 0; i < parentTreeNodeItem.ChildTreeNodeItems.Count; i++)
          {
            if ((TreeNodeItem)(TabPageData.TreeNodeItem) == parentTreeNodeItem.ChildTreeNodeItems[i])
            {
              origMoveIndex = i;
              break;
            }

          }

          // The last child, at Count-1, has no lower neighbour to swap with.
          if (origMoveIndex < (parentTreeNodeItem.ChildTreeNodeItems.Count - 1))
          {
            if (parentTreeNodeItem.ChildTreeNodeItems[origMoveIndex + 1].ObjectType != parentTreeNodeItem.ChildTreeNodeItems[origMoveIndex].ObjectType)
            {
              return;
            }

            // This is the lower neighbour whose order number is swapped.
            int relationId = parentTreeNodeItem.ChildTreeNodeItems[origMoveIndex + 1].Id;

            // With A, B, C and A at 0, removing A gives B, C, and inserting at 1 gives B, A, C.
            // The item now sits just after its old neighbour.
            parentTreeNodeItem.ChildTreeNodeItems.RemoveAt(origMoveIndex);
            parentTreeNodeItem.ChildTreeNodeItems.Insert(origMoveIndex + 1, moveTreeNodeItem);

            parentNode.Nodes.RemoveAt(origMoveIndex);
            parentNode.Nodes.Insert(origMoveIndex + 1, moveNode);


            StoreManager.StoreProvider.OpenConnection();
            int moveOrderIndex = StoreManager.StoreProvider.GetItemOrderNum(moveId, moveTreeNodeItem.ObjectType);
            StoreManager.StoreProvider.CloseConnection();

            StoreManager.StoreProvider.OpenConnection();
            int relationOrderIndex = StoreManager.StoreProvider.GetItemOrderNum(relationId, moveTreeNodeItem.ObjectType);
            StoreManager.StoreProvider.CloseConnection();

            StoreManager.StoreProvider.OpenConnection();
            StoreManager.StoreProvider.SetIndexTableOrderNum(moveId, relationOrderIndex, moveTreeNodeItem.ObjectType);
            StoreManager.StoreProvider.CloseConnection();

            StoreManager.StoreProvider.OpenConnection();
            StoreManager.StoreProvider.SetIndexTableOrderNum(relationId, moveOrderIndex, moveTreeNodeItem.ObjectType);
            StoreManager.StoreProvider.CloseConnection();

            TabPageData.DetailFormObject.TreeViewControl.SelectTreeNodeItem(moveId);
          }
        }
      }
      catch (Exception ex)
      {
        MessageHandler.ShowMessage("Error moving item in treeview down", MessageTypes.Error, ex, true);
      }
      finally
      {
        TabPageData.DetailFormObject.TreeViewControl.MoveNodesActive = false;
      }
    }

    /// <summary>
    /// This lists the items that the properties dialog can page through: grid rows of the same
    /// type, or siblings of the same type in the tree. It returns null for any other source.
    /// </summary>
    private List<ITreeNodeItem> GetRelatedTreeNodeItemsForProperties(ITreeNodeItem currTreeNodeItem)
    {
      List<ITreeNodeItem> relatedObjects = null;
      if (m_LastUsedSourceControl is DataGridViewX)
      {
        relatedObjects = new List<ITreeNodeItem>();

        foreach (DataGridViewRow row in ((DataGridViewX)m_LastUsedSourceControl).Rows)
        {
          // All rows of the grid are scanned, not only the selected ones, and the rows whose type
          // matches the current item are kept.
          if (((FindItem)row.DataBoundItem).ObjectType == currTreeNodeItem.ObjectType)
          {
            relatedObjects.Add(((FindItem)row.DataBoundItem).TreeNodeItem);
          }
        }
      }
      else
      {
        if (m_LastUsedSourceControl is ITopicTreeView)
        {
          relatedObjects = new List<ITreeNodeItem>();

          // The siblings come from the parent in the item model, in tree order, and not from the
          // selected nodes.
          foreach (ITreeNodeItem item in ((TreeNodeItem)currTreeNodeItem).ParentTreeNodeItem.ChildTreeNodeItems)
          {
            if (item.ObjectType == currTreeNodeItem.ObjectType)
            {
              relatedObjects.Add(item);
            }
          }
        }
      }
      return relatedObjects;
    }

    private void ShowProperties(System.Object sender, System.EventArgs e)
    {
      // The wait cursor covers the lookup and the dialog call, and the default cursor is restored
      // after they return.
      System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;

      // Only the first selected item is shown. This assumes the action produced at least one item.
      ITreeNodeItem currTreeNodeItem = GetRelatedTreeNodeItemsForMenuAction(sender)[0];
      List<ITreeNodeItem> relatedObjects = GetRelatedTreeNodeItemsForProperties(currTreeNodeItem);
      MenuHandler.OnShowProperties(currTreeNodeItem, relatedObjects, -1);

      System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
    }
    
    private void MultiEditConnections(System.Object sender, System.EventArgs e)
    {
      System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;

      // All items behind the action are passed together for one multi-edit.
      List<ITreeNodeItem> relatedObjects = GetRelatedTreeNodeItemsForMenuAction(sender);
      MenuHandler.OnMultiEdit(relatedObjects, -1);

      System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
    }

    private void ConnectAll(System.Object sender, System.EventArgs e)
    {
      // No items are passed; the flag alone tells connect (true) from disconnect (false).
      MenuHandler.OnConnectDisconnectAll(true);
    }

    private void DisconnectAll(System.Object sender, System.EventArgs e)
    {
      MenuHandler.OnConnectDisconnectAll(false);
    }

    private void SortAlpha(System.Object sender, System.EventArgs e)
    {
      // The item uses CheckOnClick, so Checked already holds the new state when Click fires.
      MenuHandler.OnSortAlpha(((TS.ToolStripMenuItem)sender).Checked);
    }

    private List<ITreeNodeItem> GetSelectedTreeNodeItemsFromTreeView()
    {
      // Unlike GetRelatedTreeNodeItemsForMenuAction, this always reads the main tree view's
      // selection, whatever control opened the menu.
      List<TreeNode> allSelected = MenuHandler.TopicTreeViewControl.GetSelectedTreeNodes();

      List<ITreeNodeItem> items = new List<ITreeNodeItem>();

      foreach (TreeNode node in allSelected)
      {
        items.Add((ITreeNodeItem)node.Tag);
      }

      return items;
    }

    private void RestartAll(System.Object sender, System.EventArgs e)
    {
      // The third argument is true here, which marks the action for the whole tree selection; the
      // fourth still picks restart (true) or shutdown (false).
      MenuHandler.OnShutdownOrRestartServer(GetSelectedTreeNodeItemsFromTreeView(), (List<int>)null, true, true);
    }

    private void ShutdownAll(System.Object sender, System.EventArgs e)
    {
      MenuHandler.OnShutdownOrRestartServer(GetSelectedTreeNodeItemsFromTreeView(), (List<int>)null, true, false);
    }

    private void RefreshSessionsAll(System.Object sender, System.EventArgs e)
    {
      MenuHandler.OnRefreshSessionsAll();
    }

    private void LogOffAll(System.Object sender, System.EventArgs e)
    {
      // Log off and send message share one handler, and the flag is true for sending a message.
      MenuHandler.OnLogOffOrSendMessageAll(GetRelatedTreeNodeItemsForMenuAction(sender), false);
    }

    private void SendMessageAll(System.Object sender, System.EventArgs e)
    {
      MenuHandler.OnLogOffOrSendMessageAll(GetRelatedTreeNodeItemsForMenuAction(sender), true);
    }

    private void SessionLogOff(System.Object sender, System.EventArgs e)
    {
      // These session actions pass null instead of items, and the flag means the same as in
      // LogOffAll.
      MenuHandler.SessionLogOffOrSendMessage(null, false);
    }

    private void SessionSendMessage(System.Object sender, System.EventArgs e)
    {
      MenuHandler.SessionLogOffOrSendMessage(null, true);
    }

    private void SessionShowDetailedInfo(System.Object sender, System.EventArgs e)
    {
      MenuHandler.OnSessionShowDetailedInfo();
    }

    private void ExtAppStart(System.Object sender, System.EventArgs e)
    {
      // false keeps the app's arguments, and -1 passes no positive credential id.
      MenuHandler.OnStartExtApp(GetRelatedTreeNodeItemsForMenuAction(sender), false, -1);
    }

    private void ExtAppStartNoArgs(System.Object sender, System.EventArgs e)
    {
      // true starts the app without its stored arguments.
      MenuHandler.OnStartExtApp(GetRelatedTreeNodeItemsForMenuAction(sender), true, -1);
    }

    private void ExtAppStartAs(System.Object sender, System.EventArgs e)
    {
      MenuHandler.OnStartExtApp(GetRelatedTreeNodeItemsForMenuAction(sender), false, (int)(((TS.ToolStripMenuItem)sender).Tag));
    }

    private void ExtAppStartOnConn(System.Object sender, System.EventArgs e)
    {
      // The Tag is the external app's id set by CreateExtAppContextMenu. It is passed together
      // with the items behind the action and a false flag.
      MenuHandler.OnStartExtApp(GetRelatedTreeNodeItemsForMenuAction(sender), (int)(((TS.ToolStripMenuItem)sender).Tag), false);
    }
    #endregion

    #region public functions
    /// <summary>
    /// Creation is always allowed, and no check is made.
    /// </summary>
    public bool TreeNodeItemCreate(Object newExtension)
    {
      return true;
    }


    /// <summary>
    /// This returns false if this folder or any folder below it holds private credentials of
    /// another user. It recurses through subfolders and stops at the first hit.
    /// </summary>
    bool CheckFolderForOtherPrivateCreds(int folderId)
    {
      // The result starts as true and becomes false only when this folder or a folder below it has
      // a hit.
      bool retVal = true;

      StoreManager.StoreProvider.OpenConnection();
      // The subfolders are read before this folder is checked, each read in its own store session.
      List<FolderParams> folders = StoreManager.StoreProvider.GetSubFolders(folderId, FolderTypes.Folder);
      StoreManager.StoreProvider.CloseConnection();

      StoreManager.StoreProvider.OpenConnection();
      if(StoreManager.StoreProvider.HasFolderPrivateCredsFromOtherUser(folderId))
      {
        retVal = false;
      }
      StoreManager.StoreProvider.CloseConnection();

      if (retVal)
      {
        foreach (FolderParams folder in folders)
        {
          // The recursion goes as deep as the folders are nested, and the first false ends the
          // whole search.
          if (CheckFolderForOtherPrivateCreds(folder.Id) == false)
          {
            return false;
          }
        }
      }

      return retVal;
    }

    /// <summary>
    /// Returning false cancels the delete. Every type other than CredentialsFolder is always
    /// allowed.
    /// </summary>
    public bool TreeNodeItemDelete(bool firstItem)
    {
      // Deleting a credentials folder is blocked when a deleted subtree would remove another
      // user's private credentials.
      if ((ObjectTypes)(m_TabPageData.TreeNodeItem).ObjectType == ObjectTypes.CredentialsFolder)
      {
        // hier schauen ob abgerufener folder private credentials hat und ob der user dafür berechtigt ist!
        bool retVal = CheckFolderForOtherPrivateCreds(m_TabPageData.TreeNodeItem.Id);

        if (retVal == false)
        {
          MessageHandler.ShowMessage(Resources.DeleteNotPossibleBecauseOfPrivateCreds, MessageTypes.Warning, String.Empty, false, MessageBoxButtons.OK);
          return false;
        }
      }

      return true;
    }

    /// <summary>
    /// This renames the stored record that matches the item's type. It returns false for other
    /// types, or when the record cannot be loaded.
    /// </summary>
    public bool TreeNodeItemRename(string oldName, string newName)
    {
      // Each branch reads the record, changes only its name field and writes it back under the
      // same id. Credentials and folders keep the name in Name, connections in
      // GeneralParams.ConnectionName, and external apps in DisplayName.
      bool retVal = false;

      if ((ObjectTypes)(m_TabPageData.TreeNodeItem).ObjectType == ObjectTypes.Credentials
        || (ObjectTypes)(m_TabPageData.TreeNodeItem).ObjectType == ObjectTypes.PublicCredentials)
      {
        StoreManager.StoreProvider.OpenConnection();
        CredentialsParams creds = StoreManager.StoreProvider.GetCredentials(m_TabPageData.TreeNodeItem.Id);
        StoreManager.StoreProvider.CloseConnection();

        if (creds != null)
        {
          creds.Name = newName;
          StoreManager.StoreProvider.OpenConnection();
          StoreManager.StoreProvider.SetCredentials(m_TabPageData.TreeNodeItem.Id, creds);
          StoreManager.StoreProvider.CloseConnection();
          retVal = true;
        }
      }
      else if ((ObjectTypes)(m_TabPageData.TreeNodeItem).ObjectType == ObjectTypes.Folder
        || (ObjectTypes)(m_TabPageData.TreeNodeItem).ObjectType == ObjectTypes.ExternalAppFolder
        || (ObjectTypes)(m_TabPageData.TreeNodeItem).ObjectType == ObjectTypes.CredentialsFolder)
      {
        StoreManager.StoreProvider.OpenConnection();
        FolderParams folder = StoreManager.StoreProvider.GetFolder(m_TabPageData.TreeNodeItem.Id);
        StoreManager.StoreProvider.CloseConnection();

        if (folder != null)
        {
          folder.Name = newName;
          StoreManager.StoreProvider.OpenConnection();
          StoreManager.StoreProvider.SetFolder(m_TabPageData.TreeNodeItem.Id, folder);
          StoreManager.StoreProvider.CloseConnection();
          retVal = true;
        }
      }
      else if ((ObjectTypes)(m_TabPageData.TreeNodeItem).ObjectType == ObjectTypes.Connection)
      {
        StoreManager.StoreProvider.OpenConnection();
        ConnectionParams conn = StoreManager.StoreProvider.GetConnection(m_TabPageData.TreeNodeItem.Id);
        StoreManager.StoreProvider.CloseConnection();

        if (conn != null)
        {
          conn.GeneralParams.ConnectionName = newName;
          StoreManager.StoreProvider.OpenConnection();
          StoreManager.StoreProvider.SetConnection(m_TabPageData.TreeNodeItem.Id, conn);
          StoreManager.StoreProvider.CloseConnection();
          retVal = true;
        }
      }
      else if ((ObjectTypes)(m_TabPageData.TreeNodeItem).ObjectType == ObjectTypes.ExternalApp)
      {
        StoreManager.StoreProvider.OpenConnection();
        ExternalAppParams extApp = StoreManager.StoreProvider.GetExternalApplication(m_TabPageData.TreeNodeItem.Id);
        StoreManager.StoreProvider.CloseConnection();

        if (extApp != null)
        {
          extApp.DisplayName = newName;
          StoreManager.StoreProvider.OpenConnection();
          StoreManager.StoreProvider.SetExternalApplication(m_TabPageData.TreeNodeItem.Id, extApp);
          StoreManager.StoreProvider.CloseConnection();
          retVal = true;
        }
      }

      return retVal;
    }
    #endregion

    #region public properties
    public ITabPageData TabPageData
    {
      get
      {
        return m_TabPageData;
      }
      set
      {
        m_TabPageData = value as ITabPageData;

      }
    }

    /// <summary>
    /// The tab control and the shared managers are created once, on first access. The static field
    /// means every Connection instance shares this one ConnectionTab.
    /// </summary>
    public UserControl TabPageUserControl
    {
      get
      {
        if (m_ConnectionUserControl == null)
        {
          m_ConnectionUserControl = new ConnectionTab();
          // The shared tab control is bound to the tree view of whichever instance reads this
          // property first.
          m_ConnectionUserControl.TopicTreeViewControl = TabPageData.DetailFormObject.TreeViewControl;
          m_ConnectionUserControl.ConnectionObject = this;

          m_ConnectionManager.Initialize(m_ConnectionUserControl);
          // The manager is published through ConnectionManagerAccessor, which ConnectionClosing
          // reads to count open sessions.
          ConnectionManagerAccessor.ConnectionManager = m_ConnectionManager;

          // MenuHandler is static, so these assignments set the context for every MenuHandler call
          // in this class.
          MenuHandler.TopicTreeViewControl = TabPageData.DetailFormObject.TreeViewControl;
          MenuHandler.ConnectionManager = m_ConnectionManager;
          MenuHandler.ConnectionUserControl = m_ConnectionUserControl;
          MenuHandler.ExtAppManager = m_ExtAppManager;

          m_ConnectionUserControl.SetDockingLayout();

          // Delayed connections start only after the managers and the docking layout are set up.
          m_ConnectionManager.StartDelayedConnections();
        }

        return m_ConnectionUserControl;
      }
    }
    #endregion


    /// <summary>
    /// Leaving the item needs no action.
    /// </summary>
    public void TreeNodeItemLeft()
    {
    }

    /// <summary>
    /// There is nothing to save, so it always reports success.
    /// </summary>
    public Boolean TreeNodeItemSave()
    {
      return true;
    }

    /// <summary>
    /// Changes are never reported as invalid.
    /// </summary>
    public SaveValidateResults TreeNodeItemChanged()
    {
      return SaveValidateResults.OK;
    }

    public void TabPageLoadData()
    {

    }

    public void TabPageSetFocus()
    {
      // This reads the shared tab control directly, so TabPageUserControl must already have
      // created it. An active control that is not a DockControl is ignored.
      DockControl ctrl = m_ConnectionUserControl.GetActiveDockControl() as DockControl;

      if (ctrl != null)
      {
        // Select and then Focus move the keyboard focus into the active dock window.
        ctrl.Select();
        ctrl.Focus();
      }
    }

    public void TabPageShow()
    {
      // The session watcher has no connection to select in the active connections panel.
      if ((ObjectTypes)TabPageData.TreeNodeItem.ObjectType != ObjectTypes.SessionWatcher
        && (ProfileData.GetValueAsBoolean(ProfileKeys.General_AutoSelectConnectionInActiveConnectionsPanel)))
      {
        // The open session of this item is selected in the active connections panel only when the
        // profile setting asks for it.
        m_ConnectionManager.Select(TabPageData.TreeNodeItem.Id);
      }

      if ((ObjectTypes)TabPageData.TreeNodeItem.ObjectType == ObjectTypes.Connection)
      {
        // The server log shows the logbook for the connection's id, titled with the tree text.
        m_ConnectionUserControl.RefreshServerLogDocument(TabPageData.TreeNodeItem.Id, TabPageData.TreeNodeItem.Text);
      }
      else
      {
        // For anything other than a connection, -1 and an empty name clear the server log view.
        m_ConnectionUserControl.RefreshServerLogDocument(-1, String.Empty);
      }
    }

    /// <summary>
    /// This restores the sessions recorded in the General_ConnState preference. Each one reconnects
    /// with its saved credentials, monitor, place, protocol and tab.
    /// </summary>
    private void m_CrashCheckTimer_Tick(object sender, EventArgs e)
    {
      // The timer is stopped first so that a blocking prompt or the restore loop never lets a
      // second tick run the restore again.
      m_CrashCheckTimer.Stop();

      // A value that is not a List<ConnStateParams> becomes null through the as cast, and then
      // nothing is restored.
      List<ConnStateParams> connState = prileno.vCCCommonLib.Factory.Preferences.GetPreferences.GetValueAsObject(PreferencesTypes.General_ConnState, typeof(List<ConnStateParams>), false) as List<ConnStateParams>;

      if (connState != null)
      {
        if (connState.Count > 0)
        {
          // The saved connection state is cleared before any reconnect. This happens even if the
          // user declines the prompt, so the same sessions are not offered again later.
          StoreManager.ConnStates.Clear();
          ConfigDb.SaveConfigurationValue(PreferencesTypes.General_ConnState, new List<ConnStateParams>(), typeof(List<ConnStateParams>), PreferencesPageTypes.General);

          // Activate auto reconnect
          if (ProfileData.GetValueAsBoolean(ProfileKeys.Default_AutoRestoreDisconnectedSessions)
            || (MessageHandler.ShowMessage(String.Format(Resources.MessageBox_RestoreDiscSess_Warning, connState.Count), MessageTypes.Warning, String.Empty, false, MessageBoxButtons.YesNo) == DialogResult.Yes))
          {
            // Auto restore skips the prompt. Otherwise the prompt shows the number of sessions,
            // and only Yes continues. Each session then reconnects with all four Set flags on, so
            // its saved credentials, monitor, place and protocol override the connection's
            // defaults.
            foreach (ConnStateParams entry in connState)
            {
              ConnectionOptions options = new ConnectionOptions();
              options.SetCreds = true;
              options.CredId = entry.CredId;
              options.SetMonitor = true;
              options.Monitor = entry.MonId;
              options.SetPlace = true;
              options.Place = entry.Place;
              options.SetProtocol = true;
              options.Protocol = entry.Protocol;
              // TabId has no Set flag and is copied as it is.
              options.TabId = entry.TabId;

              // Sessions connect one by one in their saved order.
              m_ConnectionManager.Connect(entry.ItemId, options);

              if (ProfileData.GetValueAsBoolean(ProfileKeys.General_UseImmediateDelayedConnections) == false)
              {
                // Unless immediate delayed connections are enabled, there is a pause of about 3
                // seconds between restored sessions: 30 steps of 100 ms. DoEvents keeps the UI
                // responsive during the pause.
                for (int x = 0; x < 30; x++)
                {
                  System.Threading.Thread.Sleep(100);
                  System.Windows.Forms.Application.DoEvents();
                }
              }
            }
          }
        }
      }
    }


    #region ITabPageExport Member

    /// <summary>
    /// Copies are allowed under any parent.
    /// </summary>
    public bool AllowCopy(ITreeNodeItem newParentTreeNodeItem)
    {
      return true;
    }

    public bool TreeNodeItemCopy(ITreeNodeItem oldTreeNodeItem, bool copyFromCommandLine)
    {
      bool retVal = false;

      ((TreeNodeItem)m_TabPageData.TreeNodeItem).ExtendedImageId = ((TreeNodeItem)oldTreeNodeItem).ExtendedImageId;
      ((TreeNodeItem)m_TabPageData.TreeNodeItem).ExtendedImageString = ((TreeNodeItem)oldTreeNodeItem).ExtendedImageString;

      // Only connections, credentials and external apps are copied, and any other type returns
      // false. The extended image of the old item has already been copied to the new one.
      if ((ObjectTypes)(oldTreeNodeItem).ObjectType == ObjectTypes.Connection)
      {
        StoreManager.StoreProvider.OpenConnection();
        ConnectionParams oldConn = StoreManager.StoreProvider.GetConnection(oldTreeNodeItem.Id);
        StoreManager.StoreProvider.CloseConnection();

        // don't use moved objects image on copy
        if ((((TreeNodeItem)m_TabPageData.TreeNodeItem).ExtendedImageId == 1) || (((TreeNodeItem)m_TabPageData.TreeNodeItem).ExtendedImageId == 2))
        {
          ((TreeNodeItem)m_TabPageData.TreeNodeItem).ExtendedImageId = 0;
        }

        if (oldConn != null)
        {
          // The stored record is cloned, then given the new item's id, parent and display text.
          // Only then is it saved under the new id.
          ConnectionParams newConn = (ConnectionParams)oldConn.Clone();
          newConn.Id = m_TabPageData.TreeNodeItem.Id;
          newConn.ParentId = m_TabPageData.TreeNodeItem.ParentId;
          newConn.GeneralParams.ConnectionName = m_TabPageData.TreeNodeItem.Text;

          StoreManager.StoreProvider.OpenConnection();
          StoreManager.StoreProvider.SetConnection(m_TabPageData.TreeNodeItem.Id, newConn);
          StoreManager.StoreProvider.CloseConnection();

          CredentialsParams creds = StoreManager.GetCredentialsFromHost(newConn.Id, true);
          SessionWatcher.Instance.SetConnection(m_TabPageData.TreeNodeItem.Id,
                                                newConn.GeneralParams.ServerName,
                                                creds != null ? creds.Domain + (creds.Domain != "" ? @"\" : "") + creds.UserName : "",
                                                creds != null ? creds.Password : null);
          retVal = true;
        }
      }
      else if ((ObjectTypes)(oldTreeNodeItem).ObjectType == ObjectTypes.Credentials ||
        (ObjectTypes)(oldTreeNodeItem).ObjectType == ObjectTypes.PublicCredentials)
      {
        StoreManager.StoreProvider.OpenConnection();
        CredentialsParams oldCreds = StoreManager.StoreProvider.GetCredentials(oldTreeNodeItem.Id);
        StoreManager.StoreProvider.CloseConnection();

        if (oldCreds != null)
        {
          CredentialsParams newCreds = (CredentialsParams)oldCreds.Clone();
          newCreds.Id = m_TabPageData.TreeNodeItem.Id;
          newCreds.ParentId = m_TabPageData.TreeNodeItem.ParentId;
          newCreds.Name = m_TabPageData.TreeNodeItem.Text;

          StoreManager.StoreProvider.OpenConnection();
          StoreManager.StoreProvider.SetCredentials(m_TabPageData.TreeNodeItem.Id, newCreds);
          StoreManager.StoreProvider.CloseConnection();
          retVal = true;
        }

        // The quick connect list is reloaded, even when the old record was not found.
        MenuHandler.RefreshQuickConnect();
      }
      else if ((ObjectTypes)(oldTreeNodeItem).ObjectType == ObjectTypes.ExternalApp)
      {
        StoreManager.StoreProvider.OpenConnection();
        ExternalAppParams oldExtApp = StoreManager.StoreProvider.GetExternalApplication(oldTreeNodeItem.Id);
        StoreManager.StoreProvider.CloseConnection();

        if (oldExtApp != null)
        {
          ExternalAppParams newExtApp = (ExternalAppParams)oldExtApp.Clone();
          newExtApp.Id = m_TabPageData.TreeNodeItem.Id;
          newExtApp.ParentId = m_TabPageData.TreeNodeItem.ParentId;
          newExtApp.DisplayName = m_TabPageData.TreeNodeItem.Text;

          StoreManager.StoreProvider.OpenConnection();
          StoreManager.StoreProvider.SetExternalApplication(m_TabPageData.TreeNodeItem.Id, newExtApp);
          StoreManager.StoreProvider.CloseConnection();
          retVal = true;
        }
      }

      return retVal;
    }
    #endregion

    #region ITabPageImport Member

    /// <summary>
    /// A refused move shows an information message and returns false without touching the store.
    /// </summary>
    public bool AllowMove(ITreeNodeItem newParentTreeNodeItem)
    {
      // A move into a parent is refused unless the user may create sub-items there.
      if (SecurityAccessor.IsAllowedForSecurityIdent(newParentTreeNodeItem.Id, newParentTreeNodeItem.ObjectType, "_CreateSubItems_") == false)
      {
        MessageHandler.ShowMessage(Resources.Security_MoveNotAllowed, MessageTypes.Information);
        return false;
      }

      if (((ObjectTypes)(m_TabPageData.TreeNodeItem).ObjectType == ObjectTypes.Connection) 
        || ((ObjectTypes)(m_TabPageData.TreeNodeItem).ObjectType == ObjectTypes.Folder)
        || ((ObjectTypes)(m_TabPageData.TreeNodeItem).ObjectType == ObjectTypes.ExternalAppFolder)
        || ((ObjectTypes)(m_TabPageData.TreeNodeItem).ObjectType == ObjectTypes.ExternalApp)
        || ((ObjectTypes)(m_TabPageData.TreeNodeItem).ObjectType == ObjectTypes.CredentialsFolder)
        || ((ObjectTypes)(m_TabPageData.TreeNodeItem).ObjectType == ObjectTypes.Credentials)
        || ((ObjectTypes)(m_TabPageData.TreeNodeItem).ObjectType == ObjectTypes.PublicCredentials))
      {
        StoreManager.StoreProvider.OpenConnection();
        // Other types pass the check and return true without any move in the store.
        StoreManager.StoreProvider.MoveItem(m_TabPageData.TreeNodeItem.Id, newParentTreeNodeItem.Id, m_TabPageData.TreeNodeItem.ObjectType, newParentTreeNodeItem.ObjectType);
        StoreManager.StoreProvider.CloseConnection();
      }

      if (((ObjectTypes)(m_TabPageData.TreeNodeItem).ObjectType == ObjectTypes.Credentials) ||
        ((ObjectTypes)(m_TabPageData.TreeNodeItem).ObjectType == ObjectTypes.PublicCredentials))
      {
        // A moved credential can change the quick connect list, so that list is refreshed.
        MenuHandler.RefreshQuickConnect();
      }

      if ((ObjectTypes)(m_TabPageData.TreeNodeItem).ObjectType == ObjectTypes.Connection)
      {
        // update session watcher
        StoreManager.StoreProvider.OpenConnection();
        ConnectionParams conn = StoreManager.StoreProvider.GetConnection(m_TabPageData.TreeNodeItem.Id);
        StoreManager.StoreProvider.CloseConnection();

        if (conn != null)
        {
          CredentialsParams creds = StoreManager.GetCredentialsFromHost(conn.Id, true);
          // After a move the credentials resolved for the host can change, so the session
          // watcher's user name and password are refreshed.
          SessionWatcher.Instance.SetUserNamePassword(m_TabPageData.TreeNodeItem.Id, creds != null ? creds.Domain + (creds.Domain != "" ? @"\" : "") + creds.UserName : "", creds != null ? creds.Password : null);
        }
      }

      // Once the security check passes, the method returns true whatever the type.
      return true;
    }

    /// <summary>
    /// Nothing is done after a move, because AllowMove already wrote it to the store.
    /// </summary>
    public void ItemMoved(ITreeNodeItem oldParentTreeNodeItem)
    {

    }
    #endregion


    #region private functions
    private void ConnectionOpening(IConnectionDocument connDoc)
    {
      // This acts only when the opened connection is this page's item. Otherwise the menu belongs
      // to another item and is left alone.
      if (this.m_TabPageData.TreeNodeItem.Id == connDoc.ConnectionParams.Id)
      {
        foreach (TS.ToolStripMenuItem item in this.m_MenuItems)
        {
          // Only items tagged with a ContextMenuItemTags value take part. The cast on the next
          // line would throw for the string tags "PROPERTIES" and "MULTIEDIT" or the int tags on
          // credential items.
          if (item.Tag != null && typeof(ContextMenuItemTags).IsInstanceOfType(item.Tag))
          {
            ContextMenuItemTags tag = (ContextMenuItemTags)item.Tag;
            if (tag == ContextMenuItemTags.Disconnect || tag == ContextMenuItemTags.Reconnect)
            {
              // This expression is always true here, because the enclosing if already holds
              // Disconnect or Reconnect. Once a connection opens, both items become enabled.
              item.Enabled = ((ContextMenuItemTags)item.Tag == ContextMenuItemTags.Disconnect || (ContextMenuItemTags)item.Tag == ContextMenuItemTags.Reconnect);
            }
          }
        }
      }
    }

    private void ConnectionClosing(IConnectionDocument connDoc)
    {
      int connectionId = connDoc.ConnectionParams.Id;

      if (this.m_TabPageData.TreeNodeItem.Id == connectionId)
      {
        foreach (TS.ToolStripMenuItem item in m_MenuItems)
        {
          if (item.Tag != null && typeof(ContextMenuItemTags).IsInstanceOfType(item.Tag))
          {
            // Root items are enabled again according to the user's rights for this connection.
            if ((ContextMenuItemTags)item.Tag == ContextMenuItemTags.ConnectRoot)
            {
              item.Enabled = SecurityAccessor.IsAllowedForSecurityIdent(connectionId, ObjectTypes.Connection, "ConnectWithOptions");
            }
            else if ((ContextMenuItemTags)item.Tag == ContextMenuItemTags.ConnectWithProtocolsRoot)
            {
              item.Enabled = SecurityAccessor.IsAllowedForSecurityIdent(connectionId, ObjectTypes.Connection, "ConnectWithProtocols");
            }
            else if ((ContextMenuItemTags)item.Tag == ContextMenuItemTags.ConnectAsRoot)
            {
              item.Enabled = SecurityAccessor.IsAllowedForSecurityIdent(connectionId, ObjectTypes.Connection, "ConnectAs");
            }
            else
            {
              // Disconnect and Reconnect are disabled only when the closing connection is the last
              // opened one for this id. For example, with two sessions open, the count is 2, so
              // the items stay enabled.
              if (ConnectionManagerAccessor.ConnectionManager.GetOpenedConnections(connectionId).Count == 1)
              {
                // Every other tagged item is enabled here. Disconnect and Reconnect are disabled.
                item.Enabled = ((ContextMenuItemTags)item.Tag != ContextMenuItemTags.Disconnect && (ContextMenuItemTags)item.Tag != ContextMenuItemTags.Reconnect);
              }
            }
          }
        }
      }
    }

    /// <summary>
    /// Spanned connections are offered only on a symmetric monitor setup.
    /// </summary>
    private bool SpannedConnectionOk()
    {
      // The result decides whether the spanned item appears in the multi-monitor part of the
      // connect options.
      return (MonitorTools.SymetricMonitorSetup() == true);
    }
    #endregion

    #region public functions
    public List<TS.ToolStripMenuItem> GetToolStripItemsForConnection(ITreeNodeItem treeNodeItem)
    {
      // The handlers are attached to the static ConnectionManager only the first time, while the
      // list is still null. Later calls only clear the list, so opening the menu again never adds
      // a second subscription.
      if (this.m_MenuItems == null)
      {
        this.m_MenuItems = new List<TS.ToolStripMenuItem>();
        m_ConnectionManager.ConnectionOpening += new ConnectionManagerEventHandlerDelegate(this.ConnectionOpening);
        m_ConnectionManager.ConnectionClosing += new ConnectionManagerEventHandlerDelegate(this.ConnectionClosing);
      }
      else
      {
        this.m_MenuItems.Clear();
      }

      // Builds into the now empty m_MenuItems and returns that same list.
      return this.GetToolStripForConnection(treeNodeItem);
    }

    /// <summary>
    /// Follows the same subscription rule as GetToolStripItemsForConnection, then builds the
    /// external app items.
    /// </summary>
    public List<TS.ToolStripMenuItem> GetToolStripItemsForExtApp(ITreeNodeItem treeNodeItem)
    {
      if (this.m_MenuItems == null)
      {
        this.m_MenuItems = new List<TS.ToolStripMenuItem>();
        m_ConnectionManager.ConnectionOpening += new ConnectionManagerEventHandlerDelegate(this.ConnectionOpening);
        m_ConnectionManager.ConnectionClosing += new ConnectionManagerEventHandlerDelegate(this.ConnectionClosing);
      }
      else
      {
        this.m_MenuItems.Clear();
      }

      return this.GetToolStripForExtApp(treeNodeItem);
    }

    private List<TS.ToolStripMenuItem> GetToolStripForExtApp(ITreeNodeItem treeNodeItem)
    {
      // start
      TS.ToolStripMenuItem item = new TS.ToolStripMenuItem();
      item.Click += new System.EventHandler(this.ExtAppStart);
      item.Text = Resources.Connection_MenuExtension_Start;
      // Both start items need read rights on the app.
      item.Enabled = SecurityAccessor.IsAllowedForSecurityIdent(treeNodeItem.Id, ObjectTypes.ExternalApp, "_Read_");
      this.m_MenuItems.Add(item);

      // start options
      item = new TS.ToolStripMenuItem();
      item.Click += new System.EventHandler(this.ExtAppStartNoArgs);
      item.Text = Resources.Connection_MenuExtension_StartWithoutArgs;
      item.Enabled = SecurityAccessor.IsAllowedForSecurityIdent(treeNodeItem.Id, ObjectTypes.ExternalApp, "_Read_");
      this.m_MenuItems.Add(item);

      // start as
      bool enableAs = SecurityAccessor.IsAllowedForSecurityIdent(treeNodeItem.Id, ObjectTypes.ExternalApp, "ExtAppStartAs");

      // as
      item = this.CreateCredsMenu(Resources.Connection_MenuExtension_StartAs_Root, true, true);
      // Here the credentials tree is always built, even without the start-as right, and only the
      // root's Enabled reflects that right.
      if (item != null)
      {
        item.Tag = ContextMenuItemTags.ConnectAsRoot;
        item.Enabled = enableAs;

        // Every submenu root hooks item_DropDownOpening so that clicks inside the submenu can find
        // the source control.
        item.DropDownOpening += new EventHandler(item_DropDownOpening);

        this.m_MenuItems.Add(item);
      }
      
      return this.m_MenuItems;
    }

    private List<TS.ToolStripMenuItem> GetToolStripForConnection(ITreeNodeItem treeNodeItem)
    {
      try
      {
        // The connection record is read once, and later the MAC address and the external
        // identifier are taken from it.
        StoreManager.StoreProvider.OpenConnection();
        ConnectionParams conn = StoreManager.StoreProvider.GetConnection(treeNodeItem.Id);
        StoreManager.StoreProvider.CloseConnection();

        // The open state sets the first Enabled value of Disconnect, Reconnect and Wake-on-LAN.
        bool isConnectionOpened = m_ConnectionManager.IsConnectionOpened(treeNodeItem.Id);

        // connect
        TS.ToolStripMenuItem item = new TS.ToolStripMenuItem();
        item.Click += new System.EventHandler(this.ConnectToServer);
        item.Text = Resources.Connection_MenuExtension_Connect;
        // The Tag lets ConnectionOpening and ConnectionClosing find this item later. Untagged
        // items are never changed by them.
        item.Tag = ContextMenuItemTags.Connect;
        this.m_MenuItems.Add(item);

        // connect options
        item = new TS.ToolStripMenuItem();
        item.Text = Resources.Connection_MenuExtension_Connect_Root;
        item.Tag = ContextMenuItemTags.ConnectRoot;
        item.Enabled = SecurityAccessor.IsAllowedForSecurityIdent(treeNodeItem.Id, ObjectTypes.Connection, "ConnectWithOptions");
        item.DropDownOpening += new EventHandler(item_DropDownOpening);
        this.m_MenuItems.Add(item);

        // Without the right, the root stays disabled and gets no children.
        if (item.Enabled)
        {
          TS.ToolStripMenuItem item2 = new TS.ToolStripMenuItem();
          item2.Click += new System.EventHandler(this.ConnectToConsole);
          item2.Text = Resources.Connection_MenuExtension_ConnectToConsole;
          item.DropDown.Items.Add(item2);

          item2 = new TS.ToolStripMenuItem();
          item2.Click += new System.EventHandler(this.ConnectInFullScreen);
          item2.Text = Resources.Connection_MenuExtension_ConnectInFullScreen;
          item2.Image = this.m_CachedImages.Images[(int)ConnectionImageTypes.Fullscreen];
          item.DropDown.Items.Add(item2);

          item2 = new TS.ToolStripMenuItem();
          item2.Click += new System.EventHandler(this.ConnectInSeparateWindow);
          item2.Text = Resources.Connection_MenuExtension_ConnectInSeparateWindow;
          item.DropDown.Items.Add(item2);

          item2 = new TS.ToolStripMenuItem();
          item2.Click += new System.EventHandler(this.ConnectInTabView);
          item2.Text = Resources.Connection_MenuExtension_ConnectInTabView;
          item.DropDown.Items.Add(item2);

          item.DropDown.Items.Add(new TS.ToolStripSeparator());

          // Monitor Menu
          if (TS.Screen.AllScreens.Length > 1)
          {
            // There is one submenu per screen, in Screen.AllScreens order. Two screens, for
            // example, give monitor 1 and monitor 2 with Tags 0 and 1.
            for (int s = 0; s < TS.Screen.AllScreens.Length; s++)
            {
              item2 = new TS.ToolStripMenuItem();
              // Monitors are numbered from 1 for display, while the Tag keeps the zero-based index
              // s.
              item2.Text = String.Format(Resources.Connection_MenuExtension_ConnectOnMonitor + (TS.Screen.AllScreens[s].Primary ? " (" + Resources.Connection_MenuExtension_ConnectOnMonitor_Primary + ")" : ""), Convert.ToString(s + 1));
              // Both child items carry s as well, so their handlers can read the screen index from
              // the clicked item.
              item2.Tag = s;

              TS.ToolStripMenuItem item3 = new TS.ToolStripMenuItem();
              item3.Click += new System.EventHandler(this.ConnectOnMonitorInFullscreen);
              item3.Image = this.m_CachedImages.Images[(int)ConnectionImageTypes.Fullscreen];
              item3.Text = Resources.Connection_MenuExtension_ConnectInFullScreen;
              item3.Tag = s;
              item2.DropDown.Items.Add(item3);

              item3 = new TS.ToolStripMenuItem();
              item3.Click += new System.EventHandler(this.ConnectOnMonitorInSeparateWindow);
              item3.Text = Resources.Connection_MenuExtension_ConnectInSeparateWindow;
              item3.Tag = s;
              item2.DropDown.Items.Add(item3);

              item.DropDown.Items.Add(item2);
            }

            // The spanned item needs several screens and a symmetric setup.
            if (this.SpannedConnectionOk())
            {
              item2 = new TS.ToolStripMenuItem();
              item2.Click += new System.EventHandler(this.ConnectSpanned);
              item2.Text = Resources.Connection_MenuExtension_ConnectSpanned;
              item.DropDown.Items.Add(item2);
            }

            item.DropDown.Items.Add(new TS.ToolStripSeparator());
          }

          item2 = new TS.ToolStripMenuItem();
          item2.Click += new System.EventHandler(this.ConnectToMgmtBoard);
          item2.Text = Resources.Connection_MenuExtension_ConnectToMgmtBoard;
          item.DropDown.Items.Add(item2);
        }

        // Protocols Options   
        item = new TS.ToolStripMenuItem();
        item.Text = Resources.Connection_MenuExtension_ConnectWithProtocols_Root;
        item.Tag = ContextMenuItemTags.ConnectWithProtocolsRoot;
        item.Enabled = SecurityAccessor.IsAllowedForSecurityIdent(treeNodeItem.Id, ObjectTypes.Connection, "ConnectWithProtocols");
        item.DropDownOpening += new EventHandler(item_DropDownOpening);
        this.m_MenuItems.Add(item);

        if (item.Enabled)
        {
          // Each protocol item forces one protocol through its handler, and its image index
          // follows ConnectionImageTypes.
          TS.ToolStripMenuItem item2 = new TS.ToolStripMenuItem();
          item2.Click += new System.EventHandler(this.ConnectViaRDP);
          item2.Text = Resources.Connection_MenuExtension_ConnectViaRDP;
          item2.Image = this.m_CachedImages.Images[(int)ConnectionImageTypes.RDP];
          item.DropDown.Items.Add(item2);

          item2 = new TS.ToolStripMenuItem();
          item2.Click += new System.EventHandler(this.ConnectViaICA);
          item2.Text = Resources.Connection_MenuExtension_ConnectViaICA;
          item2.Image = this.m_CachedImages.Images[(int)ConnectionImageTypes.ICA];
          item.DropDown.Items.Add(item2);

          item2 = new TS.ToolStripMenuItem();
          item2.Click += new System.EventHandler(this.ConnectViaVNC);
          item2.Text = Resources.Connection_MenuExtension_ConnectViaVNC;
          item2.Image = this.m_CachedImages.Images[(int)ConnectionImageTypes.VNC];
          item.DropDown.Items.Add(item2);

          item2 = new TS.ToolStripMenuItem();
          item2.Click += new System.EventHandler(this.ConnectViaSSH);
          item2.Text = Resources.Connection_MenuExtension_ConnectViaSSH;
          item2.Image = this.m_CachedImages.Images[(int)ConnectionImageTypes.SSH];
          item.DropDown.Items.Add(item2);

          item2 = new TS.ToolStripMenuItem();
          item2.Click += new System.EventHandler(this.ConnectViaTelnet);
          item2.Text = Resources.Connection_MenuExtension_ConnectViaTelnet;
          item2.Image = this.m_CachedImages.Images[(int)ConnectionImageTypes.TELNET];
          item.DropDown.Items.Add(item2);

          item2 = new TS.ToolStripMenuItem();
          item2.Click += new System.EventHandler(this.ConnectViaHTTP);
          item2.Text = Resources.Connection_MenuExtension_ConnectViaHTTP;
          item2.Image = this.m_CachedImages.Images[(int)ConnectionImageTypes.HTTP];
          item.DropDown.Items.Add(item2);

          item2 = new TS.ToolStripMenuItem();
          item2.Click += new System.EventHandler(this.ConnectViaExtApp);
          item2.Text = Resources.Connection_MenuExtension_ConnectViaExtApp;
          item2.Image = this.m_CachedImages.Images[(int)ConnectionImageTypes.EXTAPP];
          item.DropDown.Items.Add(item2);
        }

        // The ConnectAs right decides both whether the credentials tree is built and whether the
        // root is enabled.
        bool enableAs = SecurityAccessor.IsAllowedForSecurityIdent(treeNodeItem.Id, ObjectTypes.Connection, "ConnectAs");

        // as
        item = this.CreateCredsMenu(Resources.Connection_MenuExtension_ConnectAs_Root, enableAs, false);
        if (item != null)
        {
          item.Tag = ContextMenuItemTags.ConnectAsRoot;
          item.Enabled = enableAs;

          item.DropDownOpening += new EventHandler(item_DropDownOpening);

          if (enableAs)
          {
            // A separator is added only when credentials were listed above the no-credentials
            // item.
            if ((item.DropDown.Items != null) && (item.DropDown.Items.Count > 0))
            {
              item.DropDown.Items.Add(new TS.ToolStripSeparator());
            }

            TS.ToolStripMenuItem item3 = new TS.ToolStripMenuItem();
            item3.Click += new System.EventHandler(this.ConnectAs);
            item3.Text = Resources.Connection_MenuExtension_ConnectAs_NoCredentials;
            item3.Enabled = item.Enabled;
            // A Tag of 0 is the credential id passed to ConnectAs for connecting without stored
            // credentials.
            item3.Tag = 0;
            item.DropDown.Items.Add(item3);
          }

          this.m_MenuItems.Add(item);
        }

        // disconnect
        item = new TS.ToolStripMenuItem();
        item.Click += new System.EventHandler(this.DisconnectFromServer);
        item.Text = Resources.Connection_MenuExtension_Disconnect;
        item.Image = this.m_CachedImages.Images[(int)ConnectionImageTypes.DISCONNECT];
        item.Tag = ContextMenuItemTags.Disconnect;
        // It stays disabled until a session is open, and ConnectionOpening and ConnectionClosing
        // update it later.
        item.Enabled = isConnectionOpened;
        this.m_MenuItems.Add(item);

        // reconnect
        item = new TS.ToolStripMenuItem();
        item.Click += new System.EventHandler(this.Reconnect);
        item.Text = Resources.Connection_MenuExtension_Reconnect;
        item.Image = this.m_CachedImages.Images[(int)ConnectionImageTypes.RECONNECT];
        item.Tag = ContextMenuItemTags.Reconnect;
        item.Enabled = isConnectionOpened;
        this.m_MenuItems.Add(item);

        // admin
        item = new TS.ToolStripMenuItem();
        item.Text = Resources.Connection_MenuExtension_AdminWindows;
        item.Image = this.m_CachedImages.Images[(int)ConnectionImageTypes.Administration];
        // The administration right gates the whole submenu, and its children copy the root's
        // Enabled value.
        item.Enabled = SecurityAccessor.IsAllowedForSecurityIdent(treeNodeItem.Id, ObjectTypes.Connection, "AdministrationMenu");
        item.DropDownOpening += new EventHandler(item_DropDownOpening);
        this.m_MenuItems.Add(item);

        if (item.Enabled)
        {
          TS.ToolStripMenuItem item2 = new TS.ToolStripMenuItem();
          item2.Click += new System.EventHandler(this.RestartServer);
          item2.Text = Resources.Connection_MenuExtension_Restart;
          item2.Enabled = item.Enabled;
          item.DropDown.Items.Add(item2);

          item2 = new TS.ToolStripMenuItem();
          item2.Click += new System.EventHandler(this.ShutdownServer);
          item2.Text = Resources.Connection_MenuExtension_Shutdown;
          item2.Enabled = item.Enabled;
          item.DropDown.Items.Add(item2);

          item2 = new TS.ToolStripMenuItem();
          item2.Click += new System.EventHandler(this.WakeOnLan);
          item2.Text = Resources.Connection_MenuExtension_WakeOnLan;
          item2.Tag = ContextMenuItemTags.WakeOnLan;
          // Wake-on-LAN is disabled while the connection is open. It is also disabled when no MAC
          // address is stored.
          item2.Enabled = ((m_ConnectionManager.IsConnectionOpened(treeNodeItem.Id) == false) && (item.Enabled));
          if (String.IsNullOrEmpty(conn.GeneralParams.MACAddress))
          {
            item2.Enabled = false;
          }
          item.DropDown.Items.Add(item2);

          item2 = new TS.ToolStripMenuItem();
          item2.Click += new System.EventHandler(this.LogOffAll);
          item2.Text = Resources.Connection_MenuExtension_LogOffAll;
          item2.Enabled = item.Enabled;
          item.DropDown.Items.Add(new TS.ToolStripSeparator());
          item.DropDown.Items.Add(item2);

          item2 = new TS.ToolStripMenuItem();
          item2.Click += new System.EventHandler(this.SendMessageAll);
          item2.Text = Resources.Connection_MenuExtension_SendMessageAll;
          item2.Enabled = item.Enabled;
          item.DropDown.Items.Add(item2);
        }

        // admin
        item = new TS.ToolStripMenuItem();
        // The Linux submenu checks the same right and uses the same image as the Windows one.
        item.Text = Resources.Connection_MenuExtension_AdminLinux;
        item.Image = this.m_CachedImages.Images[(int)ConnectionImageTypes.Administration];
        item.Enabled = SecurityAccessor.IsAllowedForSecurityIdent(treeNodeItem.Id, ObjectTypes.Connection, "AdministrationMenu");
        item.DropDownOpening += new EventHandler(item_DropDownOpening);
        this.m_MenuItems.Add(item);

        if (item.Enabled)
        {
          TS.ToolStripMenuItem item2 = new TS.ToolStripMenuItem();
          item2.Click += new System.EventHandler(this.RestartServerLinux);
          item2.Text = Resources.Connection_MenuExtension_Restart;
          item2.Enabled = item.Enabled;
          item.DropDown.Items.Add(item2);

          item2 = new TS.ToolStripMenuItem();
          item2.Click += new System.EventHandler(this.ShutdownServerLinux);
          item2.Text = Resources.Connection_MenuExtension_Shutdown;
          item2.Enabled = item.Enabled;
          item.DropDown.Items.Add(item2);
        }

        // ESX actions are offered only for connections that have an external identifier. Such a
        // connection also needs an ancestor folder synced with ESXSync.
        if (String.IsNullOrEmpty(conn.GeneralParams.ExternalIdent) == false)
        {
          FolderParams esxFolder = null;

          // Walks from the item up through its parents and skips items that are not folders. Each
          // folder is read from the store until one with ESXSync settings is found or the top is
          // passed.
          TreeNodeItem currItem = (TreeNodeItem)treeNodeItem;

          // find esx folder
          while (currItem != null)
          {
            if ((ObjectTypes)currItem.ObjectType != ObjectTypes.Folder)
            {
              currItem = currItem.ParentTreeNodeItem;
              continue;
            }

            StoreManager.StoreProvider.OpenConnection();
            FolderParams currFolder = StoreManager.StoreProvider.GetFolder(currItem.Id);
            StoreManager.StoreProvider.CloseConnection();

            // Folders with no sync settings or with another sync type are passed over.
            if (((currFolder != null) && (currFolder.SyncParams != null)) && (currFolder.SyncParams.Type == FolderSyncType.ESXSync))
            {
              esxFolder = currFolder;
              break;
            }

            currItem = currItem.ParentTreeNodeItem;
          }

          // Without such a folder, the whole submenu is left out.
          if (esxFolder != null)
          {
            item = new TS.ToolStripMenuItem();
            item.Text = Resources.Connection_MenuExtension_AdminESX;
            item.Image = this.m_CachedImages.Images[(int)ConnectionImageTypes.Administration];
            item.Enabled = SecurityAccessor.IsAllowedForSecurityIdent(treeNodeItem.Id, ObjectTypes.Connection, "AdministrationMenu");
            item.DropDownOpening += new EventHandler(item_DropDownOpening);
            this.m_MenuItems.Add(item);

            if (item.Enabled)
            {
              // All ESX menu items share one param object through their Tag. It carries the
              // folder's sync settings, which give the server and credentials.
              ESXConsoleParam param = new ESXConsoleParam();
              param.SyncParams = esxFolder.SyncParams;
              param.ConnectionParams = conn;
              param.TreeNodeItem = treeNodeItem;

              TS.ToolStripMenuItem item2 = new TS.ToolStripMenuItem();
              item2.Click += new System.EventHandler(this.ESXConsole);
              item2.Text = Resources.Connection_MenuExtension_ESXConsole;
              item2.Enabled = item.Enabled;
              item2.Image = ModuleAccessor.GetImage16FromModule(ModuleTypes.RemoteDesktop, "prileno.vRDResources.Icons.window_black.ico");
              item2.Tag = param;

              item.DropDown.Items.Add(item2);

              item2 = new TS.ToolStripMenuItem();
              item2.Click += new System.EventHandler(this.ESXPowerOn);
              item2.Text = Resources.Connection_MenuExtension_ESXPowerOn;
              item2.Enabled = item.Enabled;
              item2.Tag = param;

              item.DropDown.Items.Add(new TS.ToolStripSeparator());
              item.DropDown.Items.Add(item2);

              item2 = new TS.ToolStripMenuItem();
              item2.Click += new System.EventHandler(this.ESXPowerOff);
              item2.Text = Resources.Connection_MenuExtension_ESXPowerOff;
              item2.Enabled = item.Enabled;
              item2.Tag = param;
              item.DropDown.Items.Add(item2);

              item2 = new TS.ToolStripMenuItem();
              item2.Click += new System.EventHandler(this.ESXPowerSuspend);
              item2.Text = Resources.Connection_MenuExtension_ESXPowerSuspend;
              item2.Enabled = item.Enabled;
              item2.Tag = param;
              item.DropDown.Items.Add(item2);

              item2 = new TS.ToolStripMenuItem();
              item2.Click += new System.EventHandler(this.ESXReset);
              item2.Text = Resources.Connection_MenuExtension_ESXReset;
              item2.Enabled = item.Enabled;
              item2.Tag = param;
              item.DropDown.Items.Add(item2);

              item2 = new TS.ToolStripMenuItem();
              item2.Click += new System.EventHandler(this.ESXGuestSystemReboot);
              item2.Text = Resources.Connection_MenuExtension_ESXReboot;
              item2.Enabled = item.Enabled;
              item2.Tag = param;

              item.DropDown.Items.Add(new TS.ToolStripSeparator());
              item.DropDown.Items.Add(item2);



              item2 = new TS.ToolStripMenuItem();
              item2.Click += new System.EventHandler(this.ESXGuestSystemShutdown);
              item2.Text = Resources.Connection_MenuExtension_ESXShutdown;
              item2.Enabled = item.Enabled;
              item2.Tag = param;
              item.DropDown.Items.Add(item2);
            }
          }
        }              
               

        // The external apps submenu mirrors the apps tree, and each app item starts that app
        // through ExtAppStartOnConn.
        item = CreateExtAppMenu();
        if (item != null)
        {
          item.DropDownOpening += new EventHandler(item_DropDownOpening);
          m_MenuItems.Add(item);
        }

        // refresh session

        item = new TS.ToolStripMenuItem();
        item.Click += new System.EventHandler(this.RefreshSessions);
        item.Text = Resources.Connection_MenuExtension_RefreshSessions;
        this.m_MenuItems.Add(item);

        return this.m_MenuItems;
      }
      catch (Exception ex)
      {
        // Any error while building shows a message and returns null. Items added before the error
        // stay in m_MenuItems.
        MessageHandler.ShowMessage(Resources.Connection_ErrorGettingConnectionMenu, MessageTypes.Error, ex, true, true);
        return null;
      }
    }

    void item_DropDownOpening(object sender, EventArgs e)
    {
      // This remembers the context menu's source control while a submenu opens, because submenu
      // clicks cannot reach it through their own owner.
      m_LastSourceControl = (object)((TS.ContextMenuStrip)((TS.ToolStripItem)sender).Owner).SourceControl;
    }

    public TS.ToolStripMenuItem GetToolStripItemForProperties()
    {
      TS.ToolStripMenuItem item = new TS.ToolStripMenuItem();
      item.Click += new System.EventHandler(this.ShowProperties);
      item.Text = Resources.Connection_MenuExtension_Properties;
      item.Tag = "PROPERTIES";
      return item;
    }

    public TS.ToolStripMenuItem GetToolStripItemForMultiEditConnections()
    {
      TS.ToolStripMenuItem item = new TS.ToolStripMenuItem();
      item.Click += new System.EventHandler(this.MultiEditConnections);
      item.Text = Resources.Connection_MenuExtension_MultiEditConnections;
      item.Tag = "MULTIEDIT";
      // The item is disabled unless the user holds the AllowMultiEdit right, and that check takes
      // no item id.
      if (SecurityAccessor.IsAllowedForSecurityIdent("AllowMultiEdit") == false)
      {
        item.Enabled = false;
      }
      return item;
    }

    /// <summary>
    /// Builds the whole context menu for this page's item into a new list on each read, and the
    /// item type decides which groups appear. A connection gets the connection items, Properties
    /// and Move Up/Down. A folder gets Connect All (when allowed), Disconnect All, sorting, server
    /// actions, Refresh All, Properties, multi edit and Move Up/Down.
    /// </summary>
    public List<TS.ToolStripMenuItem> ContextMenuItems
    {
      get
      {
        if (this.m_MenuItems == null)
        {
          m_ConnectionManager.ConnectionOpening += new ConnectionManagerEventHandlerDelegate(this.ConnectionOpening);
          m_ConnectionManager.ConnectionClosing += new ConnectionManagerEventHandlerDelegate(this.ConnectionClosing);
        }
        else
        {
          this.m_MenuItems.Clear();
        }

        // A fresh list is assigned after the null check on purpose. Testing before this line makes
        // the event hookup run once, and the Clear above only empties the list that is about to be
        // replaced.
        this.m_MenuItems = new List<TS.ToolStripMenuItem>();

        // Hole die relevanten Einstellungen aus der Datenbank, je nachdem welches TreeNodeItem ausgewählt ist
        FolderParams parentFolder = null;
        FolderParams folder = null;

        // The parent folder is looked up only for real items with a positive id. For roots and the
        // session watcher it stays null, and that null disables Move Up and Move Down further
        // down.
        if (((ObjectTypes)m_TabPageData.TreeNodeItem.ObjectType != ObjectTypes.SessionWatcher)
          && (m_TabPageData.TreeNodeItem.Id > 0))
        {
          StoreManager.StoreProvider.OpenConnection();
          parentFolder = StoreManager.StoreProvider.GetFolder(m_TabPageData.TreeNodeItem.ParentId);
          StoreManager.StoreProvider.CloseConnection();
        }

        if (((ObjectTypes)m_TabPageData.TreeNodeItem.ObjectType == ObjectTypes.ConnectionsRoot) ||
          ((ObjectTypes)m_TabPageData.TreeNodeItem.ObjectType == ObjectTypes.Folder) ||
          ((ObjectTypes)m_TabPageData.TreeNodeItem.ObjectType == ObjectTypes.CredentialsRoot) ||
          ((ObjectTypes)m_TabPageData.TreeNodeItem.ObjectType == ObjectTypes.CredentialsFolder) ||
          ((ObjectTypes)m_TabPageData.TreeNodeItem.ObjectType == ObjectTypes.ExternalAppsRoot) ||
          ((ObjectTypes)m_TabPageData.TreeNodeItem.ObjectType == ObjectTypes.ExternalAppFolder))
        {
          StoreManager.StoreProvider.OpenConnection();
          // The item's own folder record supplies the check state of the sort items.
          folder = StoreManager.StoreProvider.GetFolder(m_TabPageData.TreeNodeItem.Id);
          StoreManager.StoreProvider.CloseConnection();
        }

        TS.ToolStripMenuItem item;

        // The connection and ext-app builders append to m_MenuItems and return that same list.
        // Their return value is therefore not needed here.
        if ((ObjectTypes)m_TabPageData.TreeNodeItem.ObjectType == ObjectTypes.Connection)
        {
          this.GetToolStripForConnection(m_TabPageData.TreeNodeItem);
        }

        if (((ObjectTypes)m_TabPageData.TreeNodeItem.ObjectType == ObjectTypes.ConnectionsRoot) || ((ObjectTypes)m_TabPageData.TreeNodeItem.ObjectType == ObjectTypes.Folder))
        {
          // Connect All needs the profile setting not to disable it, and the ConnectAll right on
          // the folder.
          if (!ProfileData.GetValueAsBoolean(ProfileKeys.Default_Disable_Allow_Connect_All) && SecurityAccessor.IsAllowedForSecurityIdent(m_TabPageData.TreeNodeItem.Id, ObjectTypes.Folder, "ConnectAll"))
          {
            item = new TS.ToolStripMenuItem();

            item.Click += new System.EventHandler(this.ConnectAll);
            item.Text = Resources.Connection_MenuExtension_ConnectAll;
            this.m_MenuItems.Add(item);
          }

          item = new TS.ToolStripMenuItem();
          item.Click += new System.EventHandler(this.DisconnectAll);
          item.Text = Resources.Connection_MenuExtension_DisconnectAll;
          this.m_MenuItems.Add(item);

          item = new TS.ToolStripMenuItem();
          // Checked shows the folder's stored SortAlpha. Without a folder record it starts
          // unchecked.
          item.Checked = (folder != null) ? folder.SortAlpha : false;
          item.CheckOnClick = true;
          item.Click += new System.EventHandler(this.SortAlpha);
          item.Text = Resources.Connection_MenuExtension_SortAlpha;
          this.m_MenuItems.Add(item);

          item = new TS.ToolStripMenuItem();
          item.Text = Resources.Connection_MenuExtension_Server;
          item.Image = this.m_CachedImages.Images[(int)ConnectionImageTypes.Administration];
          item.Enabled = SecurityAccessor.IsAllowedForSecurityIdent(m_TabPageData.TreeNodeItem.Id, ObjectTypes.Folder, "AdministrationMenu");
          this.m_MenuItems.Add(item);

          if (item.Enabled)
          {
            TS.ToolStripMenuItem item2 = new TS.ToolStripMenuItem();
            item2.Click += new System.EventHandler(this.RestartAll);
            item2.Text = Resources.Connection_MenuExtension_RestartAll;
            // Both restart all and shutdown all need the RebootAll right.
            item2.Enabled = SecurityAccessor.IsAllowedForSecurityIdent(m_TabPageData.TreeNodeItem.Id, ObjectTypes.Folder, "RebootAll");
            item.DropDown.Items.Add(item2);

            item2 = new TS.ToolStripMenuItem();
            item2.Click += new System.EventHandler(this.ShutdownAll);
            item2.Text = Resources.Connection_MenuExtension_ShutdownAll;
            item2.Enabled = SecurityAccessor.IsAllowedForSecurityIdent(m_TabPageData.TreeNodeItem.Id, ObjectTypes.Folder, "RebootAll");
            item.DropDown.Items.Add(item2);
          }

          item = new TS.ToolStripMenuItem();
          item.Click += new System.EventHandler(this.RefreshSessionsAll);
          item.Text = Resources.Connection_MenuExtension_RefreshSessionsAll;
          this.m_MenuItems.Add(item);
        }

        if (((ObjectTypes)m_TabPageData.TreeNodeItem.ObjectType == ObjectTypes.CredentialsRoot) ||
          ((ObjectTypes)m_TabPageData.TreeNodeItem.ObjectType == ObjectTypes.CredentialsFolder) ||
          ((ObjectTypes)m_TabPageData.TreeNodeItem.ObjectType == ObjectTypes.ExternalAppsRoot) ||
          ((ObjectTypes)m_TabPageData.TreeNodeItem.ObjectType == ObjectTypes.ExternalAppFolder))
        {
          item = new TS.ToolStripMenuItem();
          item.Checked = (folder != null) ? folder.SortAlpha : false;
          item.CheckOnClick = true;
          item.Click += new System.EventHandler(this.SortAlpha);
          item.Text = Resources.Connection_MenuExtension_SortAlpha;
          this.m_MenuItems.Add(item);
        }


        // Every type except the session watcher gets Properties.
        if ((ObjectTypes)m_TabPageData.TreeNodeItem.ObjectType != ObjectTypes.SessionWatcher)
        {
          this.m_MenuItems.Add(this.GetToolStripItemForProperties());
        }

        if (((ObjectTypes)m_TabPageData.TreeNodeItem.ObjectType == ObjectTypes.Folder)
          || ((ObjectTypes)m_TabPageData.TreeNodeItem.ObjectType == ObjectTypes.ConnectionsRoot))
        {
          this.m_MenuItems.Add(this.GetToolStripItemForMultiEditConnections());
        }

        if ((ObjectTypes)m_TabPageData.TreeNodeItem.ObjectType == ObjectTypes.SessionWatcher)
        {
          item = new TS.ToolStripMenuItem();
          item.Click += new System.EventHandler(this.SessionLogOff);
          item.Text = Resources.Connection_MenuExtension_LogOff;
          this.m_MenuItems.Add(item);

          item = new TS.ToolStripMenuItem();
          item.Click += new System.EventHandler(this.SessionSendMessage);
          item.Text = Resources.Connection_MenuExtension_SendMessage;
          this.m_MenuItems.Add(item);

          item = new TS.ToolStripMenuItem();
          item.Click += new System.EventHandler(this.SessionShowDetailedInfo);
          item.Text = Resources.Connection_MenuExtension_ShowDetailedInfo;
          this.m_MenuItems.Add(item);
        }

        if ((ObjectTypes)m_TabPageData.TreeNodeItem.ObjectType == ObjectTypes.ExternalApp)
        {
          // External app items are appended after Properties.
          this.GetToolStripForExtApp(m_TabPageData.TreeNodeItem);
        }        

        // Move Up and Move Down are offered for every item that is neither a root nor the session
        // watcher.
        if (((ObjectTypes)m_TabPageData.TreeNodeItem.ObjectType != ObjectTypes.ConnectionsRoot) &&
          ((ObjectTypes)m_TabPageData.TreeNodeItem.ObjectType != ObjectTypes.CredentialsRoot) &&
          ((ObjectTypes)m_TabPageData.TreeNodeItem.ObjectType != ObjectTypes.ExternalAppsRoot) &&
          ((ObjectTypes)m_TabPageData.TreeNodeItem.ObjectType != ObjectTypes.SessionWatcher))
        {
          TreeNodeItem selectedTreeNode = (TreeNodeItem)m_TabPageData.TreeNodeItem;

          item = new TS.ToolStripMenuItem();
          item.Click += new System.EventHandler(this.MoveUp);
          // Both shortcut values are flag combinations that fold into Ctrl plus an arrow key.
          // Keys.Up is 0x26, which is LButton, MButton, Back, ShiftKey and Space ORed together.
          // ShowShortcutKeys is false, so the key works without showing in the menu.
          item.ShortcutKeys = Keys.LButton | Keys.MButton | Keys.Back | Keys.ShiftKey | Keys.Space | Keys.F17 | Keys.Control;
          item.ShowShortcutKeys = false;
          item.Text = Resources.Connection_MenuExtension_MoveUp;

          // Manual reordering is disabled when the parent folder sorts alphabetically, or when no
          // parent folder was loaded.
          if (((parentFolder != null) && (parentFolder.SortAlpha)) || (parentFolder == null))
          {
            item.Enabled = false;
          }

          this.m_MenuItems.Add(item);

          item = new TS.ToolStripMenuItem();
          item.Click += new System.EventHandler(this.MoveDown);
          // This is the same bit trick for Down: LButton, RButton, Back, ShiftKey and Space OR to
          // 0x28, which is Keys.Down, and Keys.Control is added.
          item.ShortcutKeys = Keys.LButton | Keys.RButton | Keys.Back | Keys.ShiftKey | Keys.Space | Keys.F17 | Keys.Control;
          item.ShowShortcutKeys = false;
          item.Text = Resources.Connection_MenuExtension_MoveDown;

          if (((parentFolder != null) && (parentFolder.SortAlpha)) || (parentFolder == null))
          {
            item.Enabled = false;
          }

          this.m_MenuItems.Add(item);
        }

        return this.m_MenuItems;
      }
    }

    /// <summary>
    /// When the menu is disabled, it returns just a root item with no children. Otherwise it
    /// mirrors the credentials tree, with -2 as the copy root id.
    /// </summary>
    private TS.ToolStripMenuItem CreateCredsMenu(string rootText, bool enabled, bool extApp)
    {
      // The root item is created in every case, so the method never returns null.
      TS.ToolStripMenuItem retVal = new TS.ToolStripMenuItem();
      retVal.Text = rootText;

      if (enabled == false)
      {
        return retVal;
      }

      TreeNodeHelper helper = new TreeNodeHelper(TopicTypes.Connections);
      helper.InitializeTreeForCopy(ObjectTypes.CredentialsRoot);
      TreeNode copyNodeRoot = helper.GetTreeNodeCopyFromInternalTree(-2, ObjectTypes.CredentialsRoot);
      NodeObjectTypeCollection nodeColl = ModuleAccessor.GetNodeObjectTypeCollection(TopicTypes.Connections);

      // The children of the copied root become the top-level entries of the submenu.
      CreateCredsContextMenu(copyNodeRoot.Nodes, retVal, nodeColl, extApp);
      return retVal;
    }

    private TS.ToolStripMenuItem CreateExtAppMenu()
    {
      TS.ToolStripMenuItem retVal = new TS.ToolStripMenuItem();
      retVal.Text = Resources.Connection_MenuExtension_ExtApps;
      retVal.Image = ModuleAccessor.GetImage16FromModule(ModuleTypes.RemoteDesktop, "prileno.vRDResources.Icons.application_network.ico");
      // The root itself records the source control when its drop-down opens.
      retVal.DropDownOpening += new EventHandler(item_DropDownOpening);

      TreeNodeHelper helper = new TreeNodeHelper(TopicTypes.Connections);
      helper.InitializeTreeForCopy(ObjectTypes.ExternalAppsRoot);
      TreeNode copyNodeRoot = helper.GetTreeNodeCopyFromInternalTree(-2, ObjectTypes.ExternalAppsRoot);
      NodeObjectTypeCollection nodeColl = ModuleAccessor.GetNodeObjectTypeCollection(TopicTypes.Connections);

      CreateExtAppContextMenu(copyNodeRoot.Nodes, retVal, nodeColl);
      return retVal;
    }

    /// <summary>
    /// This recurses through the copied credentials tree. Only credential leaves get a click
    /// handler, and folders stay as submenus. The Tag holds the item id, which is read back as the
    /// credential id.
    /// </summary>
    private void CreateCredsContextMenu(TreeNodeCollection nodes, TS.ToolStripMenuItem item, NodeObjectTypeCollection nodeColl, bool extApp)
    {
      foreach (TreeNode node in nodes)
      {
        TS.ToolStripMenuItem item2 = new TS.ToolStripMenuItem();
        TreeNodeItem tnode = (TreeNodeItem)node.Tag;

        item2.Text = tnode.Text;
        item2.Tag = tnode.Id;
        // The image comes from the node's ImageIndex in the shared type collection.
        item2.Image = nodeColl.Images.Images[tnode.ImageIndex];

        if ((tnode.ObjectType == ObjectTypes.Credentials) || (tnode.ObjectType == ObjectTypes.PublicCredentials))
        {
          if (!extApp)
          {
            item2.Click += new System.EventHandler(this.ConnectAs);
          }
          else
          {
            item2.Click += new System.EventHandler(this.StartAs);
          }
        }

        item.DropDownItems.Add(item2);

        // The method recurses into every child collection. An empty collection adds nothing, so a
        // folder without children appears as an item with no drop-down.
        if (node.Nodes != null)
        {
          this.CreateCredsContextMenu(node.Nodes, item2, nodeColl, extApp);
        }
      }
    }


    /// <summary>
    /// This mirrors the external apps tree. Only ExternalApp leaves start on click, with the Tag as
    /// the app id.
    /// </summary>
    private void CreateExtAppContextMenu(TreeNodeCollection nodes, TS.ToolStripMenuItem item, NodeObjectTypeCollection nodeColl)
    {
      foreach (TreeNode node in nodes)
      {
        TS.ToolStripMenuItem item2 = new TS.ToolStripMenuItem();
        TreeNodeItem tnode = (TreeNodeItem)node.Tag;

        item2.Text = tnode.Text;
        item2.Tag = tnode.Id;
        item2.Image = nodeColl.Images.Images[tnode.ImageIndex];

        if ((ObjectTypes)tnode.ObjectType == ObjectTypes.ExternalApp)
        {
          item2.Click += new System.EventHandler(this.ExtAppStartOnConn);
        }

        item.DropDownItems.Add(item2);

        if (node.Nodes != null)
        {
          this.CreateExtAppContextMenu(node.Nodes, item2, nodeColl);
        }
      }
    }

    #endregion

    public void Dispose()
    {
      throw new Exception("The method or operation is not implemented.");
    }

    #region Export/Import

    /// <summary>
    /// Builds the export features in a fixed order: connections, CSV, external apps, backup and,
    /// for the SQL store only, database backup. The first three are enabled by item type, and then
    /// all of them are limited by the ExportImport and BackupRestore rights.
    /// </summary>
    public List<ImportExportData> ExportFeatures()
    {
      List<ImportExportData> retVal = new List<ImportExportData>();
      SelectStandardFileControl connectionsExportStandardControl = new SelectStandardFileControl();
      connectionsExportStandardControl.ExportConfiguration = true;
      // The filter uses the file dialog format of description and pattern pairs separated by a
      // vertical bar.
      connectionsExportStandardControl.FileFilter = "vRD export files (*.vre)|*.vre|All files (*.*)|*.*";
      retVal.Add(new ImportExportData(Resources.Connections_Export_Text, connectionsExportStandardControl));

      SelectStandardFileControl connectionsCSVExportStandardControl = new SelectStandardFileControl();
      connectionsCSVExportStandardControl.ExportConfiguration = true;
      connectionsCSVExportStandardControl.FileFilter = "csv files (*.csv)|*.csv";
      retVal.Add(new ImportExportData(Resources.Connections_Export_CSV_Text, connectionsCSVExportStandardControl));

      SelectStandardFileControl externalApplicationsExportStandardControl = new SelectStandardFileControl();
      externalApplicationsExportStandardControl.ExportConfiguration = true;
      externalApplicationsExportStandardControl.FileFilter = "vRD ex. app. export files (*.vra)|*.vra|All files (*.*)|*.*";
      retVal.Add(new ImportExportData(Resources.ExApp_Export_Text, externalApplicationsExportStandardControl));

      // Every feature starts disabled and is enabled per item type. The indices 0, 1 and 2 match
      // the order in which the features are added above.
      retVal[0].Enabled = false;
      retVal[1].Enabled = false;
      retVal[2].Enabled = false;

      // Connection exports are enabled for the connections root and for folders. On a credentials
      // folder, for example, all three stay disabled.
      if (((ObjectTypes)m_TabPageData.TreeNodeItem.ObjectType == ObjectTypes.ConnectionsRoot) ||
        ((ObjectTypes)m_TabPageData.TreeNodeItem.ObjectType == ObjectTypes.Folder))
      {
        retVal[0].Enabled = true;
        retVal[1].Enabled = true;
      }

      if (((ObjectTypes)m_TabPageData.TreeNodeItem.ObjectType == ObjectTypes.ExternalAppsRoot) ||
        ((ObjectTypes)m_TabPageData.TreeNodeItem.ObjectType == ObjectTypes.ExternalAppFolder))
      {
        retVal[2].Enabled = true;
      }

      SelectStandardFileControl backupExportStandardControl = new SelectStandardFileControl();
      backupExportStandardControl.ExportConfiguration = true;
      backupExportStandardControl.FileFilter = "vRD backup files (*.vrb)|*.vrb|All files (*.*)|*.*";
      // Backup is always added at index 3. The database backup is added at index 4 only for the
      // SQL store, which is why index 4 is touched only behind the same check.
      retVal.Add(new ImportExportData(Resources.Connections_Backup_Text, backupExportStandardControl));

      if (StoreManager.StoreProvider is prileno.vRDCommonLib.Providers.SQLStoreProvider)
      {
        SelectStandardFileControl backupDBExportStandardControl = new SelectStandardFileControl();
        backupDBExportStandardControl.ExportConfiguration = true;
        backupDBExportStandardControl.FileFilter = "vRD SQL database backup files (*.vrsb)|*.vrsb|All files (*.*)|*.*";
        retVal.Add(new ImportExportData(Resources.Connections_Backup_DB_Text, backupDBExportStandardControl));
      }

      // The rights are applied last, so they can only turn features off.
      if (SecurityAccessor.IsAllowedForSecurityIdent("ExportImport") == false)
      {
        retVal[0].Enabled = false;
        retVal[1].Enabled = false;
        retVal[2].Enabled = false;
      }

      if (SecurityAccessor.IsAllowedForSecurityIdent("BackupRestore") == false)
      {
        retVal[3].Enabled = false;

        if (StoreManager.StoreProvider is prileno.vRDCommonLib.Providers.SQLStoreProvider)
        {
          retVal[4].Enabled = false;
        }
      }

      return retVal;
    }

    public void ExportStart(string featureName, UserControl featureControl)
    {
      // The cast needs the feature control to be the SelectStandardFileControl built in
      // ExportFeatures.
      string fileName = ((SelectStandardFileControl)featureControl).FileName;

      try
      {
        // A path that FileInfo rejects also lands in the catch and stops the export.
        System.IO.FileInfo fileInfo = new System.IO.FileInfo(fileName);

        // A missing target directory is created first. If that fails, the export stops with a
        // warning.
        if (!fileInfo.Directory.Exists)
        {
          fileInfo.Directory.Create();
        }
      }
      catch (Exception ex)
      {
        MessageHandler.ShowMessage(Resources.CreateDirFailed, MessageTypes.Warning, ex, true);
        return;
      }

      // Features are matched by their localized display text, so these strings must equal the ones
      // used in ExportFeatures.
      if (featureName == Resources.Connections_Export_Text)
      {
        MenuHandler.OnExport(fileName);
      }
      else if (featureName == Resources.Connections_Export_CSV_Text)
      {
        MenuHandler.OnCSVExport(fileName);
      }
      else if (featureName == Resources.Connections_Backup_Text)
      {
        MenuHandler.OnBackup(fileName, false);
      }
      else if (featureName == Resources.Connections_Backup_DB_Text)
      {
        MenuHandler.OnBackup(fileName, true);
      }
      else if (featureName == Resources.ExApp_Export_Text)
      {
        // External apps use the same export call as connections.
        MenuHandler.OnExport(fileName);
      }
    }

    /// <summary>
    /// Mirrors ExportFeatures with the same order and the same rules. Only the two non-CSV imports
    /// show the overwrite check box.
    /// </summary>
    public List<ImportExportData> ImportFeatures()
    {
      List<ImportExportData> retVal = new List<ImportExportData>();
      SelectStandardFileControl connectionsExportStandardControl = new SelectStandardFileControl();
      connectionsExportStandardControl.ExportConfiguration = false;
      connectionsExportStandardControl.ShowOverwriteCheckBox = true;
      connectionsExportStandardControl.FileFilter = "vRD export files (*.vre)|*.vre|All files (*.*)|*.*";
      retVal.Add(new ImportExportData(Resources.Connections_Import_Text, connectionsExportStandardControl));

      SelectStandardFileControl connectionsCSVExportStandardControl = new SelectStandardFileControl();
      connectionsCSVExportStandardControl.ExportConfiguration = false;
      connectionsCSVExportStandardControl.ShowOverwriteCheckBox = false;
      connectionsCSVExportStandardControl.FileFilter = "csv files (*.csv)|*.csv";
      retVal.Add(new ImportExportData(Resources.Connections_Import_CSV_Text, connectionsCSVExportStandardControl));

      SelectStandardFileControl externalApplicationsExportStandardControl = new SelectStandardFileControl();
      externalApplicationsExportStandardControl.ExportConfiguration = false;
      externalApplicationsExportStandardControl.ShowOverwriteCheckBox = true;
      externalApplicationsExportStandardControl.FileFilter = "vRD ex. app. export files (*.vra)|*.vra|All files (*.*)|*.*";
      retVal.Add(new ImportExportData(Resources.ExApp_Import_Text, externalApplicationsExportStandardControl));

      retVal[0].Enabled = false;
      retVal[1].Enabled = false;
      retVal[2].Enabled = false;

      if (((ObjectTypes)m_TabPageData.TreeNodeItem.ObjectType == ObjectTypes.ConnectionsRoot) ||
        ((ObjectTypes)m_TabPageData.TreeNodeItem.ObjectType == ObjectTypes.Folder))
      {
        retVal[0].Enabled = true;
        retVal[1].Enabled = true;
      }

      if (((ObjectTypes)m_TabPageData.TreeNodeItem.ObjectType == ObjectTypes.ExternalAppsRoot) ||
        ((ObjectTypes)m_TabPageData.TreeNodeItem.ObjectType == ObjectTypes.ExternalAppFolder))
      {
        retVal[2].Enabled = true;
      }

      SelectStandardFileControl backupExportStandardControl = new SelectStandardFileControl();
      backupExportStandardControl.ExportConfiguration = false;
      backupExportStandardControl.ShowOverwriteCheckBox = false;
      // Restore also accepts mRemote XML files as well as vRD backups.
      backupExportStandardControl.FileFilter = "vRD backup files (*.vrb)|*.vrb|mRemote XML files (*.xml)|*.xml|All files (*.*)|*.*";
      retVal.Add(new ImportExportData(Resources.Connections_Restore_Text, backupExportStandardControl));

      if (StoreManager.StoreProvider is prileno.vRDCommonLib.Providers.SQLStoreProvider)
      {
        SelectStandardFileControl backupDBExportStandardControl = new SelectStandardFileControl();
        backupDBExportStandardControl.ExportConfiguration = false;
        backupDBExportStandardControl.ShowOverwriteCheckBox = false;
        backupDBExportStandardControl.FileFilter = "vRD SQL database backup files (*.vrsb)|*.vrsb|All files (*.*)|*.*";
        retVal.Add(new ImportExportData(Resources.Connections_Restore_DB_Text, backupDBExportStandardControl));
      }

      if (SecurityAccessor.IsAllowedForSecurityIdent("ExportImport") == false)
      {
        retVal[0].Enabled = false;
        retVal[1].Enabled = false;
        retVal[2].Enabled = false;
      }

      if (SecurityAccessor.IsAllowedForSecurityIdent("BackupRestore") == false)
      {
        retVal[3].Enabled = false;

        if (StoreManager.StoreProvider is prileno.vRDCommonLib.Providers.SQLStoreProvider)
        {
          retVal[4].Enabled = false;
        }
      }

      return retVal;
    }

    /// <summary>
    /// The feature is matched by display text, exactly like ExportStart. Both imports pass true as
    /// the third argument.
    /// </summary>
    public void ImportStart(string featureName, UserControl featureControl)
    {
      if (featureName == Resources.Connections_Import_Text)
      {
        // OverwriteData comes from the check box shown for this feature.
        MenuHandler.OnImport(((SelectStandardFileControl)featureControl).FileName, ((SelectStandardFileControl)featureControl).OverwriteData, true);
      }
      else if (featureName == Resources.Connections_Restore_Text)
      {
        MenuHandler.OnRestore(((SelectStandardFileControl)featureControl).FileName, false);
      }
      else if (featureName == Resources.Connections_Restore_DB_Text)
      {
        MenuHandler.OnRestore(((SelectStandardFileControl)featureControl).FileName, true);
      }
      else if (featureName == Resources.Connections_Import_CSV_Text)
      {
        MenuHandler.OnCSVImport(((SelectStandardFileControl)featureControl).FileName);
      }
      else if (featureName == Resources.ExApp_Import_Text)
      {
        MenuHandler.OnImport(((SelectStandardFileControl)featureControl).FileName, ((SelectStandardFileControl)featureControl).OverwriteData, true);
      }
    }

    #endregion

    /// <summary>
    /// A double click connects or opens a connection, starts an external app, or opens the
    /// properties of credentials. Any other type does nothing.
    /// </summary>
    public void DoubleClick()
    {
      // A connection follows the Default_Double_Click_Connect setting, exactly like the plain
      // Connect menu item.
      if ((ObjectTypes)this.m_TabPageData.TreeNodeItem.ObjectType == ObjectTypes.Connection)
      {
        if (ProfileData.GetValueAsBoolean(ProfileKeys.Default_Double_Click_Connect))
        {
          MenuHandler.OnConnectOrOpen(new List<ITreeNodeItem>(new ITreeNodeItem[] { this.m_TabPageData.TreeNodeItem }));
        }
        else
        {
          ResetConnectionOptions();
          MenuHandler.OnConnectToServer(new List<ITreeNodeItem>(new ITreeNodeItem[] { this.m_TabPageData.TreeNodeItem }), m_ConnectionOptions);
        }
      }
      else if ((ObjectTypes)this.m_TabPageData.TreeNodeItem.ObjectType == ObjectTypes.ExternalApp)
      {
        MenuHandler.OnStartExtApp(new List<ITreeNodeItem>(new ITreeNodeItem[] { this.m_TabPageData.TreeNodeItem }), false, -1);
      }
      else if ((ObjectTypes)this.m_TabPageData.TreeNodeItem.ObjectType == ObjectTypes.Credentials || (ObjectTypes)this.m_TabPageData.TreeNodeItem.ObjectType == ObjectTypes.PublicCredentials)
      {
        // Credentials open their properties with related items for paging, chosen by the last used
        // source control.
        MenuHandler.OnShowProperties(this.m_TabPageData.TreeNodeItem, GetRelatedTreeNodeItemsForProperties(this.m_TabPageData.TreeNodeItem), -1);
      }
    }

    /// <summary>
    /// This maps the active docked panel to its help topic number. 8910 is the fallback when no
    /// panel matches.
    /// </summary>
    public int HelpTopicId
    {
      get
      {
        if (m_ConnectionUserControl != null)
        {
          if (m_ConnectionUserControl.MyActiveDockControlContent != null)
          {
            // The first matching type wins. Connection, external app and overview windows share
            // one topic, and ComponentCheckControl gets the same number as the fallback.
            if (m_ConnectionUserControl.MyActiveDockControlContent is ConnectionControl)
            {
              return 8922;
            }

            if (m_ConnectionUserControl.MyActiveDockControlContent is ExternalAppControl)
            {
              return 8922;
            }

            if (m_ConnectionUserControl.MyActiveDockControlContent is OverviewControl)
            {
              return 8922;
            }

            if (m_ConnectionUserControl.MyActiveDockControlContent is ServerLogControl)
            {
              return 8914;
            }

            if (m_ConnectionUserControl.MyActiveDockControlContent is ComponentCheckControl)
            {
              return 8910;
            }

            if (m_ConnectionUserControl.MyActiveDockControlContent is FindInTreeViewControl)
            {
              return 8923;
            }

            if (m_ConnectionUserControl.MyActiveDockControlContent is MessagesControl)
            {
              return 8915;
            }

            if (m_ConnectionUserControl.MyActiveDockControlContent is HistoryControl)
            {
              return 8907;
            }

            if (m_ConnectionUserControl.MyActiveDockControlContent is QuickConnectControl)
            {
              return 8906;
            }
          }
        }
        return 8910;
      }
    }

    #region ImportExport

    /// <summary>
    /// Export and import are offered for every item except the session watcher.
    /// </summary>
    public bool ExportButtonEnabled()
    {
      if ((ObjectTypes)m_TabPageData.TreeNodeItem.ObjectType == ObjectTypes.SessionWatcher)
      {
        return false;
      }
      return true;
    }

    public bool ImportButtonEnabled()
    {
      if ((ObjectTypes)m_TabPageData.TreeNodeItem.ObjectType == ObjectTypes.SessionWatcher)
      {
        return false;
      }
      return true;
    }
    #endregion

    /// <summary>
    /// Window messages are forwarded only after the tab control has been created.
    /// </summary>
    public void _WndProc(ref Message m)
    {
      if (m_ConnectionUserControl != null)
      {
        m_ConnectionUserControl._WndProc(ref m);
      }
    }
  }
}
