/*
 * Supplies the module that ModuleAccessor loads in these tests. The class counts calls to its init
 * and exit hooks in static fields and names the structure XML embedded in this assembly.
 * LoadAsLicensedModule installs fresh private module lists in ModuleAccessor, clears its cache,
 * and calls its private LoadModulesByList with a single Core 7.0 licence entry pointing at this
 * assembly, so verification is skipped. Because all of this state is static, the assembly
 * attribute turns off parallel test execution.
 */
using System.Collections;
using System.Collections.Generic;
using System.Reflection;
using System.Resources;
using prileno.CommonLib.License;
using prileno.vCCAPI.Modules;
using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.ModuleAccess;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace prileno.vCCCommonLib.Tests
{
    /// <summary>
    /// A module as the loader finds it in a module DLL: this test assembly with its embedded
    /// structure XML.
    /// </summary>
    public class TestModule : IModule, IModuleInit, IModuleExit
    {
        /// <summary>
        /// Static so the counts hold across every instance the loader creates; tests compare values
        /// before and after a call.
        /// </summary>
        public static int InitializeCalls;
        public static int ExitCalls;

        public string ModuleName { get { return "TestModule"; } }
        public string ModuleDescription { get { return "Module of the tests"; } }
        /// <summary>
        /// Manifest resource name of the structure XML embedded in this assembly, from which the
        /// loader builds topics and object types.
        /// </summary>
        public string[] ModuleStructXmlName { get { return new[] { "prileno.vCCCommonLib.Tests.TestModuleStructure.xml" }; } }
        public ResourceManager ResourceManager { get { return null; } }

        public bool InitializeModule()
        {
            InitializeCalls++;
            return true;
        }

        public bool ExitModule()
        {
            ExitCalls++;
            return true;
        }

        /// <summary>
        /// Loads this assembly as the Core module of the licence list, the way LoadModules does
        /// once the licence is verified.
        /// </summary>
        public static bool LoadAsLicensedModule()
        {
            List<IModuleComplete> modules = new List<IModuleComplete>();
            List<IModuleComplete> allModules = new List<IModuleComplete>();
            // The fresh lists replace ModuleAccessor's private fields and are the same objects
            // passed to LoadModulesByList, so modules from earlier tests do not accumulate.
            SetField("m_Modules", modules);
            SetField("m_AllModules", allModules);
            ModuleAccessor.ClearCache();
            ArrayList list = new ArrayList();
            // Core and 7.0 are the name and version under which this assembly is expected to load.
            list.Add(new LicenseModule(typeof(TestModule).Assembly.Location, "Core", "7.0", string.Empty, null, int.MaxValue, int.MaxValue, false, ProductType.Enterprise));
            return (bool)typeof(ModuleAccessor).GetMethod("LoadModulesByList", BindingFlags.NonPublic | BindingFlags.Static)
                .Invoke(null, new object[] { list, true, modules, allModules });
        }

        /// <summary>
        /// Writes a private static field of ModuleAccessor by reflection; GetField returns null for
        /// an unknown name, so a misspelt name fails with NullReferenceException.
        /// </summary>
        public static void SetField(string name, object value)
        {
            typeof(ModuleAccessor).GetField(name, BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, value);
        }
    }
}
