namespace prileno.vCCAPI.Modules
{
    /// <summary>
    /// The modules of the vCC. A name that stands beside another with the same value
    /// is a second name of that module.
    /// </summary>
    public enum ModuleTypes
    {
        None = 0,
        Undefined = None,
        Unknown = None,
        UnknownModuleType = None,

        // the core module with the vCC resources
        Core = 1,
        Common = Core,
        GLOBAL = Core,
        VCC = Core,
        Vcc = Core,
        vCCDesktop = Core,
        vCCDesktopFrontend = Core,
        DesktopFrontend = Core,
        vCCResources = Core,

        CustomModule = 2,

        // remote desktop
        RemoteDesktop = 3,
        vRD = RemoteDesktop,
        vcRD = RemoteDesktop,
        RDAdminModule = RemoteDesktop,
        vRemoteDesktop = RemoteDesktop,
        vRDResources = RemoteDesktop,
        vWinCommonModule = RemoteDesktop,
        vModule = RemoteDesktop,

        // virtual environments
        VE = 4,
        vVEVMware = 26,
        ModuleType26 = vVEVMware,
        VMware = vVEVMware,
        ESXServer = vVEVMware,
        VirtualCenter = vVEVMware,
        vVEXen = 27,
        ModuleType27 = vVEXen,
        Xen = vVEXen,
        vVEHyperV = 28,
        ModuleType28 = vVEHyperV,
        HyperV = vVEHyperV,
    }

    /// <summary>
    /// Result of the version check of a module's database part.
    /// </summary>
    public enum InstallValidation
    {
        FreshInstall = 0,
        NotInstalled = FreshInstall,
        UpToDate = 1,
        SameVersion = UpToDate,
        DatabaseUpdate = 2,
        CanUpgrade = DatabaseUpdate,
        NoUpdate = 3,
        CanNotUpgrade = NoUpdate,
    }
}
