namespace prileno.vCCCommonLib.ExceptionHandler
{
	#region vCCExceptionSource Enumeration        
    /// <summary>
    /// vCCExceptionSource specifies the source location of the exception.
    /// </summary>
    public enum vCCExceptionSource
    {
        /// <summary>
        /// Applicationmodule vBMAnalyse (Source obsolete)
        /// </summary>
        vBMAnalyse = 0,
        /// <summary>
        /// Applicationmodule vIMBM via Remoting server
        /// </summary>
        vIMBMRemoting = 1,

        /// <summary>
        /// Applicationmodule vCC
        /// </summary>
        vCC = 2,
        /// <summary>
        /// No applicationmodule defined (used)
        /// </summary>
        vAC = 3,
        /// <summary>
        /// Applicationmodule vADS
        /// </summary>
        vADS = 4,
        /// <summary>
        /// Applicationmodule vICM
        /// </summary>
        vICM = 5,
        /// <summary>
        /// No applicationmodule defined (used)
        /// </summary>
        vIR = 6,
        /// <summary>
        /// Applicationmodule vMF
        /// </summary>
        vMF = 7,
        /// <summary>
        /// Applicationmodule vBMCustomSettings
        /// </summary>
        vBMCustomSettings = 8,
        /// <summary>
        /// All database related exceptions, no business model
        /// </summary>
        DataBase = 9,
        /// <summary>
        /// All exceptions occured during login process and by framework
        /// </summary>
        Login = 10,
        /// <summary>
        /// Applicationmodule vIMBMTemplate
        /// </summary>
        vIMBMTemplates = 11,
        /// <summary>
        /// Applicationmodule vIMBMNewdialog
        /// </summary>
        vIMBMNewdialog = 12,

        /// <summary>
        /// Applicationmodule vOSD
        /// </summary>
        vOSD = 13,

        /// <summary>
        /// Applicationmodule vFRD
        /// </summary>
        vFRD = 14,

        /// <summary>
        /// Applicationmodule vNetInstall
        /// </summary>
        vNetInstall = 15,

        /// <summary>
        /// Applicationmodule vIP
        /// </summary>
        vIP = 16,

        /// <summary>
        /// Applicationmodule vBM
        /// </summary>
        vBM = 17,

        /// <summary>
        /// Applicationmodule vASM
        /// </summary>
        vASM = 18,

        /// <summary>
        /// Applicationmodule vPD
        /// </summary>
        vPD = 19,

        /// <summary>
        /// Applicationmodule vWDS
        /// </summary>
        vWDS = 20,

        /// <summary>
        /// Applicationmodule vQM
        /// </summary>
        vQM = 21,

        /// <summary>
        /// OS-Deployment-Module
        /// </summary>
        vOSDeploy = 22,

        /// <summary>
        /// Applicationmodule vSL
        /// </summary>
        vSL = 23,

        /// <summary>
        /// Applicationmodule vINV
        /// </summary>
        vINV = 24,

        /// <summary>
        /// Applicationmodule vCPS
        /// </summary>
        vCPS = 25,

        /// <summary>
        /// Applicationmodule vRD
        /// </summary>
        vRD = 26,

        /// <summary>
        /// Applicationmodule vVM
        /// </summary>
        vVM = 27,

        /// <summary>
        /// Applicationmodule vCXS
        /// </summary>
        vCXS = 28,

        /// <summary>
        /// Applicationmodule vMSH
        /// </summary>
        vMSH = 29,

        // names the other parts use
        Database = DataBase,
        CheckArgument = vCC,
        CheckForUpdates = vCC,
        Desktop = vCC,
        DialogAdministration = vCC,
        BackendException = vCC,
        EXCEPTION_USERINTERFACE = vCC,
        FrontEnd = vCC,
        PresentationFrontend = vCC,
        TreeView = vCC,
        UI = vCC,
        vCCFrontend = vCC,
        SourceModule26 = vRD,
        SourceModule27 = vVM,
        SourceModule28 = vCXS,
        VEx = vVM,
        vVE_VMware = vVM,
        vVE_ESXServer = vVM,
        vVE_vCenter = vVM,
        vVE_VirtualCenter = vVM,
        vVEVMware = vVM,
        vCentralESX = vVM,
        vCentralVCenter = vVM,
        vVEvESXTaskEvents = vVM,
        vVEvSphereTaskEvents = vVM,
        VE_Browse_vVM = vVM,
        ManageEnvironment = vVM,
        VSH = vMSH,
        vVE_HyperV = vMSH,
        vVE_Microsoft = vMSH,
        vVEHyperV = vMSH,
        HyperVEnvironment = vMSH,
        VE_Browse_vMSH = vMSH,
        vVECloneHostClicked = vMSH,
        Dialog_ValidateEnvironmentSettings = vMSH,
        VXs = vCXS,
        vVE_XenServer = vCXS,
        vVE_Citrix = vCXS,
        vVEXen = vCXS,
        XenServerEnvironment = vCXS,
        vVEXenServerTaskEvents = vCXS,
        VE_Browse_vCXS = vCXS,
        vCentralPVS = vCPS,
        vVE = 30,
        vVE_Common = vVE,
        vVEGeneral = vVE,
        vCentralGENERAL = vVE,
        vVirtualEnvironment = vVE,
        vCloudEnvironment = vVE,
        VE_Browse = vVE,
        SourceUnknown = 31,
        vUnknown = SourceUnknown,
        None = SourceUnknown
    }
    #endregion
}
