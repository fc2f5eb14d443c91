using System.Reflection;
using System.Resources;
using prileno.vCCAPI.Modules;

namespace prileno.vCCResources
{
    /// <summary>
    /// The core module: the vCC strings, errors and icons that the desktop and its parts load
    /// from this assembly.
    /// </summary>
    public class ModuleStructure : IModule
    {
        private ResourceManager m_ResourceManager = new ResourceManager("prileno.vCCResources.vCCStrings", Assembly.GetExecutingAssembly());

        public string ModuleName
        {
            get { return "vCC"; }
        }

        public string ModuleDescription
        {
            get { return "vCC core"; }
        }

        public string[] ModuleStructXmlName
        {
            get { return new string[] { "prileno.vCCResources.ModuleStructure.xml" }; }
        }

        public ResourceManager ResourceManager
        {
            get { return m_ResourceManager; }
        }
    }
}
