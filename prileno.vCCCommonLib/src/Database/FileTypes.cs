/*
 * Gives each kind of stored file a fixed integer code. The values have gaps: 8–9, 11, 14, 26–29,
 * 31–49, 53–59 and 61–69. A new member given a value already in use becomes an alias of that
 * member and not a distinct code.
 */
namespace prileno.vCCCommonLib.Database
{
    public enum FileTypes
    {
        /// <summary>
        /// None (0) is the default of an unset FileTypes field.
        /// </summary>
        None = 0,
        IcsSetupExe = 1,
        VttExe = 2,
        InsComAcExe = 3,
        vSitDll = 4,
        DefaultCss = 5,
        DefaultPrintCss = 6,
        DefaultXsl = 7,
        DrsSetupExe = 10,
        vQDSSetupExe = 12,
        vQLSSetupExe = 13,
        IntelCpuCountDll = 15,
        WiseExt64Dll = 16,
        X64DispatcherDll = 17,
        InteropComAdminDll = 18,
        SetIdentityLocalSystemExe = 19,
        vADSSetup = 20,
        vTTServiceSetupExe = 21,
        vttINI = 22,
        ModComExe = 23,
        ModComINi = 24,

        OpsQuickCfgExe = 25,

        AltirisDeployjob = 30,

        vPDSetupAssemblyInfoCs = 50,
        vPDSetupAppIco = 51,
        vPDSetupProgramCs = 52,

        DownloadLinksZip = 60,

        // names the other parts use
        ConnectionIcon = 70
    }
}
