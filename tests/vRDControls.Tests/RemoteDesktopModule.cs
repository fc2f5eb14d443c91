using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using prileno.CommonLib.License;
using prileno.vCCAPI;
using prileno.vCCAPI.Common;
using prileno.vCCAPI.Helper;
using prileno.vCCAPI.Resources;
using prileno.vCCCommonLib.Helper;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.ModuleAccess;
using prileno.vCCCommonLib.User;
using prileno.vRDCommonLib;
using prileno.vRDControls.TabPages;
using prileno.vRDResources;
using TD.SandDock;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace prileno.vRDControls.Tests
{
    /// <summary>
    /// The remote desktop module as the program has it once the licence is verified: loaded from
    /// vRDResources.dll by ModuleAccessor beside the core module, and initialized in file mode on
    /// an empty store.
    /// </summary>
    public static class RemoteDesktopModule
    {
        public static bool Load(bool fileMode)
        {
            GetXmlConfiguration.FileMode = fileMode;
            List<IModuleComplete> modules = new List<IModuleComplete>();
            SetField("m_Modules", modules);
            SetField("m_AllModules", new List<IModuleComplete>());
            ModuleAccessor.ClearCache();
            ArrayList list = new ArrayList();
            list.Add(new LicenseModule(typeof(prileno.vCCResources.ModuleStructure).Assembly.Location, "Core", "7.0", string.Empty, null, int.MaxValue, int.MaxValue, false, ProductType.Enterprise));
            list.Add(new LicenseModule(typeof(ModuleStructure).Assembly.Location, "RemoteDesktop", "7.0", string.Empty, null, int.MaxValue, int.MaxValue, false, ProductType.Enterprise));
            return (bool)typeof(ModuleAccessor).GetMethod("LoadModulesByList", BindingFlags.NonPublic | BindingFlags.Static)
                .Invoke(null, new object[] { list, true, modules, new List<IModuleComplete>() });
        }

        /// <summary>
        /// Loads the module in file mode for a logged-on user, initializes it on a new, empty
        /// store file and opens its workspace the way the connection tab page does when an item
        /// is selected.
        /// </summary>
        public static ModuleStructure Initialize()
        {
            Thread.CurrentPrincipal = new vCCPrincipal(new vCCIdentity(vCCAuthType.StandaloneUsernamePassword, true, "tester", string.Empty, string.Empty));
            Assert.True(Load(true));
            File.Delete(Path.Combine(GetXmlConfiguration.ConfigurationFolderUser, "vRDStore.xml"));
            StoreManager.StoreProvider = null;
            ModuleStructure module = (ModuleStructure)ModuleAccessor.GetModule(prileno.vCCAPI.Modules.ModuleTypes.RemoteDesktop).ModuleData.ModuleOriginal;
            Assert.True(module.InitializeModule());
            // each call is a new start of the program: the windows of the last one close, and the
            // connection tab page joins its workspace anew when a tree opens it
            if (MenuHandler.ConnectionManager != null)
                MenuHandler.ConnectionManager.DisconnectAll();
            typeof(Connection).GetField("m_ConnectionUserControl", BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, null);
            typeof(SessionWatcher).GetField("m_Instance", BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, null);
            // the desktop is set once for the process; each start has a new desktop window
            if (DesktopAccessor.DesktopInterface == null)
                DesktopAccessor.DesktopInterface = new TestDesktop();
            ((TestDesktop)DesktopAccessor.DesktopInterface).Restart();
            ResourcesAccessor.StandardImages = new StandardImages();
            ResourcesAccessor.StandardStrings = new StandardResources();
            TraceLogAccessor.TraceLog = new TraceLogHelper(string.Empty);
            // the program loads the tab pages from beside it
            LicenseHandler.WebAppFolder = System.AppDomain.CurrentDomain.BaseDirectory;
            // until a tree opens the tab page, the module has a connection manager without windows
            ConnectionManager manager = new ConnectionManager();
            ConnectionManagerAccessor.ConnectionManager = manager;
            MenuHandler.ConnectionManager = manager;
            MenuHandler.ConnectionUserControl = null;
            return module;
        }

        private static void SetField(string name, object value)
        {
            typeof(ModuleAccessor).GetField(name, BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, value);
        }
    }

    /// <summary>
    /// The desktop window the connection windows open in.
    /// </summary>
    public class TestDesktop : IDesktop
    {
        private Form m_Form;
        private SandDockManager m_SandDockManager;

        /// <summary>
        /// A new start of the program: the desktop window of the last start closes with the
        /// windows of its workspace, and a new one with its own dock manager opens.
        /// </summary>
        public void Restart()
        {
            if (m_Form != null)
                m_Form.Dispose();
            m_Form = new Form();
            m_SandDockManager = new SandDockManager { DockSystemContainer = m_Form, OwnerForm = m_Form };
        }

        public Form DesktopWindow { get { return m_Form; } }
        public ContainerControl DockContainerControl { get { return m_Form; } }
        public Component SandDockManager { get { return m_SandDockManager; } }
        public Component DotNetBarManager { get { return null; } }
        public bool ExpertMode { get { return true; } }
        public void SetTitle(string title) { }
        public void ShowTreeviewControl(bool show) { }
        public void ChangeTopic(TopicTypes topicType) { }
        public void RefreshTreeView(TopicTypes topicType) { }
        public void RefreshTreeView(TopicTypes topicType, bool withoutUIRefresh) { }
        public void RefreshTreeView(TopicTypes topicType, TreeNode startNode) { }
        public void ExitApplication() { }
        public void SetProgressBarVisible(bool visible) { }
        public void SetProgressBarText(string text) { }
        public void SetProgressBarPercentage(int percentage) { }
        public void SaveProgressBarText() { }
        public void RestoreProgressBarText() { }
    }
}
