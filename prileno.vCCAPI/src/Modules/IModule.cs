using System.Resources;

namespace prileno.vCCAPI.Modules
{
    /// <summary>
    /// Interface of a vCC module. The desktop loads every class of a licensed module DLL
    /// that implements it.
    /// </summary>
    public interface IModule
    {
        /// <summary>
        /// Gets the name of the module.
        /// </summary>
        string ModuleName { get; }

        /// <summary>
        /// Gets the description of the module.
        /// </summary>
        string ModuleDescription { get; }

        /// <summary>
        /// Gets the names of the embedded module structure XML files.
        /// </summary>
        string[] ModuleStructXmlName { get; }

        /// <summary>
        /// Gets the resources of the module.
        /// </summary>
        ResourceManager ResourceManager { get; }
    }
}
