/*
 * Tests how ModuleAccessor loads modules. One test passes a licence that does not verify to
 * LoadModules and expects the verification error, while the parsed module list is still kept. The
 * others skip verification by calling the private LoadModulesByList through TestModule, then read
 * the topics, object types, tab pages, preference pages and administration menu built from
 * TestModule's embedded structure XML. The lifecycle test counts hook calls through TestModule's
 * static counters, so it compares against values read beforehand.
 */
using System.Collections;
using System.Collections.Generic;
using System.Reflection;
using prileno.CommonLib.License;
using prileno.vCCAPI;
using prileno.vCCAPI.Modules;
using prileno.vCCAPI.TabPage;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.ExceptionHandler;
using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.Factory.Preferences;
using prileno.vCCCommonLib.ModuleAccess;
using Xunit;

namespace prileno.vCCCommonLib.Tests
{
    public class ModuleAccessorTests
    {
        /// <summary>
        /// Licence XML listing a single Core module, which LoadModules is expected to reject at
        /// verification.
        /// </summary>
        private const string LICENSE = "<License><ProductType>Enterprise</ProductType><Modules><Module DllName=\"vRDResources.dll\" UniqueName=\"Core\" Version=\"7.0\" /></Modules></License>";

        [Fact]
        public void LoadModules_RefusesLicenceThatDoesNotVerify()
        {
            // as the program starts: the licence of the preferences, remote desktop product
            GetPreferences.UpdateConfigValue(PreferencesTypes.CoreLicense.ToString(), LICENSE);
            GetXmlConfiguration.RemoteDesktop = true;
            vCCException ex = Assert.Throws<vCCException>(() => ModuleAccessor.LoadModules());
            Assert.Equal("Error to verify Licensefile!", ex.Message);
            // The licence is parsed before verification fails, so License already holds the listed
            // module.
            Assert.Equal("vRDResources.dll", ModuleAccessor.License.Modules[0].DllName);
        }

        [Fact]
        public void LoadModules_ReadsModuleStructureOfModuleDll()
        {
            Assert.True(TestModule.LoadAsLicensedModule());
            Assert.True(ModuleAccessor.IsModuleLoaded(ModuleTypes.Core));
            Assert.Equal("TestModule", ModuleAccessor.GetModule(ModuleTypes.Core).ModuleName);

            ArrayList topics = ModuleAccessor.GetTopics(new TopicCollection());
            Assert.Equal(TopicTypes.RemoteDesktop, Assert.IsType<Topic>(Assert.Single(topics)).TopicType);

            NodeObjectTypeCollection types = ModuleAccessor.GetNodeObjectTypeCollection(TopicTypes.RemoteDesktop);
            // Types 9001 and 9002 come from TestModule's structure XML: 9001 is a required
            // category below the virtual root, and 9002 is the data item allowed below 9001.
            NodeObjectType connection = types.GetItem((ObjectTypes)9002);
            Assert.Equal("Connection", connection.TextForNewItem);
            Assert.Equal(10, connection.MaxSize);
            Assert.Equal((ObjectTypes)9001, Assert.Single(types.GetVirtualRootItem().RequiredCategories).ChildObjectType);
            Assert.Equal((ObjectTypes)9002, Assert.Single(types.GetItem((ObjectTypes)9001).AllowedDataItems).ChildObjectType);
            Assert.NotNull(types.Images.Images[connection.ImageIndex]);
            Assert.NotNull(ModuleAccessor.GetImageForObjectType((ObjectTypes)9002, true));

            ArrayList tabPages = ModuleAccessor.GetObjectTypeTabPages((ObjectTypes)9002);
            // Tab pages are expected in the order the structure lists them.
            Assert.Equal(new[] { "First", "Second" }, new[] { ((TabPageType)tabPages[0]).Title, ((TabPageType)tabPages[1]).Title });
            Assert.Equal("Test.Page", ((PreferencesTabPage)Assert.Single(ModuleAccessor.GetPreferencesTabPages())).ControlFullName);

            ArrayList menu = ModuleAccessor.GetAdministrationMenuItems(TopicTypes.RemoteDesktop);
            Assert.Equal("Connections only", ((AdministrationMenuItem)menu[0]).MenuText);
            Assert.Equal(-1, ((AdministrationMenuItem)menu[1]).ShowForTopicType);
        }

        /// <summary>
        /// Only the Core 7.0 entry used by LoadAsLicensedModule loads this assembly; entries for
        /// Core 5.0 and vRD 7.0 point at the same file but are expected to add nothing.
        /// </summary>
        [Fact]
        public void LoadModules_SkipsStructureOfAnotherModuleOrVersion()
        {
            List<IModuleComplete> modules = new List<IModuleComplete>();
            ArrayList list = new ArrayList();
            list.Add(new LicenseModule(typeof(TestModule).Assembly.Location, "Core", "5.0", string.Empty, null, 1, 1, false, ProductType.Enterprise));
            list.Add(new LicenseModule(typeof(TestModule).Assembly.Location, "vRD", "7.0", string.Empty, null, 1, 1, false, ProductType.Enterprise));
            // The private loader is called directly, so no licence verification takes place.
            typeof(ModuleAccessor).GetMethod("LoadModulesByList", BindingFlags.NonPublic | BindingFlags.Static)
                .Invoke(null, new object[] { list, true, modules, new List<IModuleComplete>() });
            Assert.Empty(modules);
        }

        [Fact]
        public void ModuleLifecycle_NotifiesModules()
        {
            TestModule.LoadAsLicensedModule();
            // The counters are static and grow across tests, so the expected values are taken
            // relative to their current values.
            int init = TestModule.InitializeCalls, exit = TestModule.ExitCalls;
            ModuleAccessor.InitializeModules();
            Assert.True(ModuleAccessor.ExitModules());
            Assert.Equal(init + 1, TestModule.InitializeCalls);
            Assert.Equal(exit + 1, TestModule.ExitCalls);
            // ExitModules leaves the loaded module in the list.
            Assert.Single(ModuleAccessor.Modules);
        }
    }
}
