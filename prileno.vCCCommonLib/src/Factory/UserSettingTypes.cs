using System.Linq;

namespace prileno.vCCCommonLib.Factory
{
    /// <summary>
    /// Mit , getrennte Schlüssel von 100-999 Menüauswahlanzeige
    /// </summary>
	public enum UserSettingTypes
    {
		/// <summary>Menüauswahl</summary>
		MenuSelection = 100,
		/// <summary>Baumansichtanzeige</summary>
		TreeView = 200,
		/// <summary>Baumansichtgröße</summary>
		TreeViewSize = 300,
		/// <summary>Benutzeranmeldedaten</summary>
		UserLoginData = 350,
		/// <summary>Hinweisdialoge</summary>
		ShowHintsDialog = 400,
				
        /// <summary>Policy setting for page vVM \ ESX Host</summary>
        vVMESXHostPageShowTemplates = 1301,
        /// <summary>Policy setting for page vVM \ ESX Farm Folder</summary>
        vVMESXFarmFolderPageShowOnlyVMs = 1302,
        /// <summary>Policy setting default for Tasks and Events Dialog</summary>
        vVMTasksEventsDialog = 1303,

        /// <summary>Policy setting for page in vCXS space</summary>
        vCXSHostPageShowTemplates = 1311,
        /// <summary>Policy setting for page in vCXS room</summary>
        vCXSFarmFolderPageShowOnlyVMs = 1312,
        /// <summary>Policy setting default for Tasks and Events Dialog</summary>
        vCXSTasksEventsDialog = 1313,

        /// <summary>Policy setting for page in vMSH space</summary>
        vMSHHostPageShowTemplates = 1321,
        /// <summary>Policy setting for page in vMSH room</summary>
        vMSHFarmFolderPageShowOnlyVMs = 1322,
        /// <summary>Policy setting default for Tasks and Events Dialog</summary>
        vMSHTasksEventsDialog = 1323,

        /// <summary>Policy setting in the CustomSettingsAdministration</summary>
        vBMCustomSettingsAdministrationExpertmode = 2001,

        /// <summary>Policy setting in module vBM Newserver</summary>
        vBMNewServerLastUsedTemplate = 2002,

        /// <summary>Policy setting in module vBM Filtering</summary>
        vBMShowIPv4IPv6 = 2003,

        /// <summary>Policy setting in the JobAdministration</summary>
        vSRVJobAdministrationExpertmode = 2101,

        /// <summary>Policy setting not showing the script save message in ICM</summary>
        MessageICMScriptSave = 5000,

        /// <summary>Policy setting not showing the script set save message in ICM</summary>
        MessageICMScriptSetSave = 5001,

        /// <summary>Policy setting not showing the folder message in ICM</summary>
        MessageICMFolder = 5002,

        /// <summary>Policy setting not showing the folder message in SMS</summary>
        MessageSMSFolder = 5003,

        /// <summary>Policy setting not showing the information to transfer release</summary>
        MessageICMTransferRelease = 5004,

        /// <summary>Policy setting not showing start installation message in ADS</summary>
        MessageADSStartInstalltion = 5050,

        /// <summary>Policy setting not showing assign image sysprep set in ADS</summary>
        MessageADSAssignImageSysprepSet = 5051,

        /// <summary>Policy setting not showing farm message in Remoting</summary>
        MessageRemotingFarm = 5070,

        /// <summary>Policy setting not showing zone message in Remoting</summary>
        MessageRemotingZone = 5071,

        /// <summary>Policy setting not showing server message in Remoting</summary>
        MessageRemotingServer = 5072,

        /// <summary>Policy setting not showing are you sure message in newdialog</summary>
        MessageNewdialogAreYouSure = 5073,

        /// <summary>Policy setting not showing start msg for farm desk. deploy</summary>
        MessageRDStartFarm = 5080,
        /// <summary>Policy setting not showing start msg for server desk. deploy</summary>
        MessageRDStartServer = 5081,

        /// <summary>Policy setting not showing start msg for farm remote start</summary>
        MessageCPSStartFarm = 5085,
        /// <summary>Policy setting not showing start msg for server remote start</summary>
        MessageCPSStartServer = 5086,

        /// <summary>Policy setting not showing remove locks msg</summary>
        MessageCPSRemoveLocks = 5087,

        /// <summary>Policy setting not showing remove computer from PVS</summary>
        MessageCPSRemoveComputerFromPVS = 5088,

        /// <summary>Policy setting not showing install fx 3.0 msg</summary>
        MessageCPSInstallFx30 = 5089,

        /// <summary>Policy setting to identify delay</summary>
        ReportingRefreshDelay = 6000,

        /// <summary>Policy (bool-list of all cached modules)</summary>
        vPD_ActiveView = 7000,

        // names the other parts use
        HideHints = ShowHintsDialog,
        LOGIN_START = UserLoginData,
        EssxShowOnlyVMs = vVMESXFarmFolderPageShowOnlyVMs,
        HyperV_Show_Only_VMs = vMSHFarmFolderPageShowOnlyVMs,
        vCenterShowOnlyVMs = 1304,
        VMwareTasksFlexGridLayout = 1305,
        VMwareEventsFlexGridLayout = 1306,
        VMwareAlarmsFlexGridLayout = 1307,
        VMwareVMWareVCestructureOptions = 1308,
        VMwareVMWareVIestructureOptions = 1309,
        VMwareXenServerestructureOptions = 1314,
        VEMsVpcShow = 1330,
        VEMsVsShow = 1331,
        VEXenShow = 1332

    }
}
