using System;
using System.Resources;
using System.Windows.Forms;
using prileno.vCCAPI.Modules;

namespace prileno.vCCCommonLib.Factory
{
    /// <summary>
    /// Interface über ICompareable wird ein IModule vergleichbar.
    /// Die internen und öffentlichen Eigenschaften werden zusätzlich offengelegt.
    /// </summary>
    public interface IModuleComplete : IModule, IComparable
    {
        /// <summary>
        /// Der interne XML-Dateiname.
        /// </summary>
        string[] ModuleStructXmlName
        { get; set; }

        /// <summary>
        /// Die interne Ressource.
        /// </summary>
        ResourceManager ResourceManager
        { get; set; }

        /// <summary>
        /// Der Modulname.
        /// </summary>
        string ModuleName
        { get; set; }

        /// <summary>
        /// Die Modulbeschreibung.
        /// </summary>
        string ModuleDescription
        { get; set; }

        /// <summary>
        /// Die Moduldaten.
        /// </summary>
        ModuleData ModuleData
        { get; set; }

        /// <summary>
        /// Der Changelog des Views im XML-Format.
        /// </summary>
        ResourceManager ChangeLogResources { get; set; }
    }
}
