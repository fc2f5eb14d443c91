using System.Collections.Generic;
using System.Xml;
using prileno.CommonLib.License;
using prileno.vCCAPI.Modules;

namespace prileno.vCCCommonLib.Factory
{
    /// <summary>
    /// What the loader knows of a loaded module: its type, its structure documents, the licence
    /// entry it was loaded for and the module instance itself.
    /// </summary>
    public class ModuleData
    {
        public ModuleTypes ModuleEnum { get; set; }
        public List<XmlDataDocument> ModuleStructData { get; set; } = new List<XmlDataDocument>();
        public string ImagePath { get; set; } = string.Empty;
        public bool IsAlwaysActive { get; set; }
        public bool IsSubModule { get; set; }
        public bool IsCustomModule { get; set; }
        public bool IsActive { get; set; } = true;
        public string ModuleVersion { get; set; } = string.Empty;
        public LicenseModule LicenseModule { get; set; }
        public IModule ModuleOriginal { get; set; }
    }
}
