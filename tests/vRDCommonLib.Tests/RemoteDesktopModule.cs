/*
 * Sets the static module and licence state the library reads at run time: file mode, the standard
 * images and strings, a standalone signed-in principal, the core and remote desktop resource
 * assemblies loaded as modules, and an Enterprise licence. Once a licence is present, a repeated
 * Load only resets the licence, so the modules are loaded a single time per process.
 */
using System.Collections;
using System.Collections.Generic;
using System.Reflection;
using prileno.CommonLib.License;
using prileno.vCCAPI.Resources;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Helper;
using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.ModuleAccess;
using prileno.vCCCommonLib.User;

namespace prileno.vRDCommonLib.Tests
{
    /// <summary>
    /// The modules as the program has them once the licence is verified: the core module and the
    /// remote desktop module from vRDResources.dll, in file mode, under an Enterprise licence.
    /// </summary>
    public static class RemoteDesktopModule
    {
        public static void Load()
        {
            GetXmlConfiguration.FileMode = true;
            ResourcesAccessor.StandardImages = new StandardImages();
            ResourcesAccessor.StandardStrings = new StandardResources();
            System.Threading.Thread.CurrentPrincipal = new vCCPrincipal(new vCCIdentity(vCCAuthType.StandaloneUsernamePassword, true, "tester", string.Empty, string.Empty));
            // A licence that is already set means an earlier call loaded the modules; only the
            // licence is reset.
            if (ModuleAccessor.License != null)
            {
                SetLicense(ProductType.Enterprise);
                return;
            }
            List<IModuleComplete> modules = new List<IModuleComplete>();
            // The private module lists are replaced before loading. The same list object is passed
            // to LoadModulesByList below, so the loaded modules land in m_Modules.
            SetField("m_Modules", modules);
            SetField("m_AllModules", new List<IModuleComplete>());
            ModuleAccessor.ClearCache();
            ArrayList list = new ArrayList();
            list.Add(new LicenseModule(typeof(prileno.vCCResources.ModuleStructure).Assembly.Location, "Core", "7.0", string.Empty, null, int.MaxValue, int.MaxValue, false, ProductType.Enterprise));
            list.Add(new LicenseModule(typeof(prileno.vRDResources.ModuleStructure).Assembly.Location, "RemoteDesktop", "7.0", string.Empty, null, int.MaxValue, int.MaxValue, false, ProductType.Enterprise));
            typeof(ModuleAccessor).GetMethod("LoadModulesByList", BindingFlags.NonPublic | BindingFlags.Static)
                .Invoke(null, new object[] { list, true, modules, new List<IModuleComplete>() });
            SetLicense(ProductType.Enterprise);
        }

        public static void SetLicense(ProductType productType)
        {
            // The product type's enum name goes into a minimal licence document that readLicense
            // parses.
            SetField("m_License", LicenseHandler.readLicense("<License><ProductType>" + productType + "</ProductType></License>"));
        }

        private static void SetField(string name, object value)
        {
            typeof(ModuleAccessor).GetField(name, BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, value);
        }
    }
}
