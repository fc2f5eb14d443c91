using System.Collections.Generic;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using prileno.vCCAPI.Common;
using prileno.vCCAPI.NewDialog;
using prileno.vCCAPI.TabPage;

namespace prileno.vCCAPI
{
    /// <summary>
    /// Sets and gets all informations of a viewer parameter.
    /// Use this object in the Tag property of the WindowsForm TreeNode class.
    /// </summary>
    public interface INewTreeNodeItem
    {
        /// <summary>
        /// Id from the corresponding templateitem
        /// </summary>
        int TemplateItemID
        {
            get;
            set;
        }

        /// <summary>
        /// Returns the templateitemid for the given farm tabpagetype
        /// </summary>
        /// <param name="farmTabpageType">farm tabpagetype</param>
        /// <returns>the templateitemid</returns>
        int ParameterTemplateID(TabPageTypes farmTabpageType);

        /// <summary>
        /// Gets the parameter template ID.
        /// </summary>
        /// <param name="parameterObjectType">The parameter objecttypes possible
        /// <para>vAP_Category_AccountSecurity</para>
        /// <para>vAP_Category_ResourceSecurity</para>
        /// <para>vAP_Farms</para>
        /// </param>
        /// <returns>the parameter template id</returns>
        int ParameterTemplateID(ObjectTypes parameterObjectType);

        /// <summary>
        /// Returns the templateitemid for the given farm tabpagetype -
        /// but if the parameterTemplateItemID is not set,
        /// and the parameterTemplateIDChanged was set before,
        /// the modified templateitemid will be returned.
        /// </summary>
        /// <param name="farmTabpageType">farm tabpagetype</param>
        /// <returns>the templateitemid</returns>
        int ParameterTemplateIDChanged(TabPageTypes farmTabpageType);

        /// <summary>
        /// Gets the parameter template ID -
        /// but if the parameterTemplateItemID is not set,
        /// and the parameterTemplateIDChanged was set before,
        /// the modified templateitemid will be returned.
        /// </summary>
        /// <param name="parameterObjectType">The parameter objecttypes possible
        /// <para>vAP_Category_AccountSecurity</para>
        /// <para>vAP_Category_ResourceSecurity</para>
        /// <para>vAP_Farms</para>
        /// </param>
        /// <returns>the parameter template id</returns>
        int ParameterTemplateIDChanged(ObjectTypes parameterObjectType);
    }

    /// <summary>
    /// Address all free treenode types
    /// </summary>
    public interface INodeObjectType
    {
        TopicTypes TopicType { get; }
        ObjectTypes ObjectType { get; }
        string TextForNewItem { get; }
        int MinSize { get; }
        int MaxSize { get; }
    }

	/// <summary>
	/// Interface for the TopicTreeView control. It will be used
	/// from the plugins.
	/// </summary>
	public interface ITopicTreeView
	{
		/// <summary>
		/// Gets the image of the current selected object type for the new dialog.
		/// </summary>
		Image SelectedObjectTypeImage { get; }

		/// <summary>
		/// Returns a ValidateResults for a proposed item text; showCancelButton lets the user
		/// cancel, which comes back as CanceledByUser.
		/// </summary>
		ValidateResults CheckItemTextRules(ITreeNodeItem item, string newText, ITreeNodeItem startNode, bool showMessage, 
                                            bool directEdit, bool showCancelButton);

		/// <summary>
		/// Redraw tree and keep selected node.
		/// </summary>
		void RedrawTree();

		/// <summary>
		/// Refresh tree and keep selected node.
		/// </summary>
		void RefreshTree();

		/// <summary>
		/// Refresh tree from a certain start node.
		/// </summary>
		/// <param name="startItem">startItem</param>
		void RefreshTree(ITreeNodeItem startItem);
        
        /// <summary>
		/// Refresh tree from a certain start node.
		/// </summary>
		/// <param name="startNode">startNode</param>
		void RefreshTree(TreeNode startNode);

		/// <summary>
		/// Refresh tree from a certain start node.
		/// </summary>
		/// <param name="startItemId">startItemId</param>
		void RefreshTree(int startItemId);

		/// <summary>
		/// Gets the selected WindowsForm TreeNode from the TreeView.
		/// </summary>
		/// <returns>TreeNode object</returns>
		TreeNode GetSelectedTreeNode();

        /// <summary> 
        /// Gets all the selected WindowsForm TreeNodes from the TreeView.
		/// </summary>
		/// <returns>TreeNode list</returns>
		List<TreeNode> GetSelectedTreeNodes();
        
        /// <summary>
        /// Gets all the selected WindowsForm TreeNodeItems from the TreeView.
        /// </summary>
        /// <returns>TreeNodeItem list</returns>
        List<ITreeNodeItem> GetSelectedTreeNodeItems();
        
        /// <summary>
		/// Changes the SubType of the selected node to another SubType.
		/// </summary>
		void ChangeCurrentSubType();

		/// <summary>
		/// Recalculates the image of the item that was defined by its id.
		/// </summary>
		/// <param name="id">id of the data item</param>
		void RefreshImageOfItem(int id);

        /// <summary>
        /// Recalculates the image of the item.
        /// </summary>
        /// <param name="item">Item whose image to be recalculated</param>
        void RefreshImageOfItem(ITreeNodeItem item);

		/// <summary>
		/// Alters the image id of the current selected tree view item.
		/// </summary>
		/// <param name="imageId">the new image id</param>
		void ChangeCurrentImageId(int imageId);

		/// <summary>
		/// Alters the image id of a given tree view item defined by its id.
		/// </summary>
		/// <param name="treeNodeItemId">id of the tree view item</param>
		/// <param name="imageId">the new image id</param>
		void ChangeCurrentImageId(int treeNodeItemId, int imageId);

		/// <summary>
		/// Selects a tree node defined by the datatreenode item.
		/// </summary>
        /// <param name="item">item to select in the tree view</param>
		void SelectTreeNodeItem(ITreeNodeItem item);
        
        /// <summary>
        /// Select a Datatreenode in the tab page control.
        /// </summary>
        /// <param name="item">item to select in the tree view</param>
        /// <param name="tab">tab page to show</param>
        void SelectTreeNodeItem(ITreeNodeItem item, prileno.vCCAPI.TabPage.TabPageTypes tab);

		/// <summary>
		/// Selects a tree node defined by a id.
		/// </summary>
		/// <param name="treeNodeItemId">DataItem ID</param>
		void SelectTreeNodeItem(int treeNodeItemId);

		/// <summary>
		/// Selects a tree node defined by a id.
		/// </summary>
		/// <param name="treeNodeItemId">DataItem ID</param>
		/// <param name="tab">TabPageTypes</param>
		void SelectTreeNodeItem(int treeNodeItemId, prileno.vCCAPI.TabPage.TabPageTypes tab);

        /// <summary>
        /// Gets the tree node item defined by its id.
        /// </summary>
        /// <param name="treeNodeItemId">DataItem ID</param>
        /// <returns>the tree node item</returns>
        ITreeNodeItem GetTreeNodeItem(int treeNodeItemId);
		
		/// <summary>
		/// Sets an extension user control.
		/// </summary>
		/// <param name="extensionControl">the extension control</param>
		void SetExtensionUserControl(Control extensionControl);

		/// <summary>
		/// Gets the collection of all root items of the tree view.
		/// </summary>
		TreeNodeCollection RootItems { get; }

		/// <summary>
		/// Determines if the user is allowed to move tree nodes
		/// by using drag and drop.
		/// </summary>
		bool MoveNodesActive { set; }

		/// <summary>
		/// Deletes a tree node item.
		/// </summary>
        /// <param name="deleteItem">The tree node item to delete.</param>
		void DeleteTreeNodeItem(ITreeNodeItem deleteItem);

        /// <summary>
        /// Deletes the child items of the tree node item.
        /// </summary>
        /// <param name="deleteItem">The tree node item whose children should be deleted.</param>
        void DeleteTreeNodeItemChilds(ITreeNodeItem deleteItem);

        /// <summary>
        /// Should be used if NewTreeNode() will be replaced
        /// and the trailing nodes needs to get created
        /// Adds in a transaction all childs under startItem
        /// </summary>
        /// <param name="startItem">the item to add the childs under</param>
        /// <param name="childs">the childs to add</param>
        void NewTreeNodeChilds(ITreeNodeItem startItem, List<NewDialogData> childs);
    }

	/// <summary>
	/// Helper class for fast tree node acess.
	/// </summary>
	public interface ITreeNodeHelper
	{
		/// <summary>
		/// Returns a list of ITreeNodeItem by a data item.
		/// </summary>
        /// <param name="dataItemId">data item to get</param>
		/// <param name="objectType">The object type to look on.</param>
		/// <returns>the treenode</returns>
		List<ITreeNodeItem> GetTreeNodeChildsById(int dataItemId, ObjectTypes objectType);

        /// <summary>
        /// Returns a list of ITreeNodeItem by a data item.
        /// </summary>
        /// <param name="dataItemId">data item to get</param>
        /// <param name="objectTypes">List objecttype to search for</param>
        /// <returns>the found items</returns>
        List<ITreeNodeItem> GetTreeNodeChildsById(int dataItemId, List<ObjectTypes> objectTypes);

        /// <summary>
        /// Returns all tree node childs of a specified treenode by
        /// a List of ObjectTypes.
        /// </summary>
        /// <param name="objectType">List of ObjectTypes to search for</param>
        /// <param name="startNode">startNode to start the search</param>
        /// <returns>the found items</returns>
        List<ITreeNodeItem> GetTreeNodeChildsByType(List<ObjectTypes> objectType, ITreeNodeItem startNode);

        /// <summary>
        /// Returns all tree node childs of a specified treenode by
        /// an ObjectType.
        /// </summary>
        /// <param name="objectType">ObjectType to search for</param>
        /// <param name="startNode">startNode to start the search</param>
        /// <returns>the found items</returns>
        List<ITreeNodeItem> GetTreeNodeChildsByType(ObjectTypes objectType, ITreeNodeItem startNode);

        /// <summary>
        /// Returns all tree node childs of a specified treenode by
        /// a name of the item.
        /// </summary>
        /// <param name="objectType">ObjectType to search for</param>
        /// <param name="startNode">startNode to start the search</param>
        /// <param name="itemName">Sets the ItemName of the ITreeNodeItem object</param>
        /// <returns>the found items</returns>
        List<ITreeNodeItem> GetTreeNodeChildsByType(ObjectTypes objectType, ITreeNodeItem startNode, string itemName);

		/// <summary>
		/// returns a copy of the TreeNode of an specified datatreenode item
		/// </summary>
        /// <param name="itemId">data item to get</param>
		/// <param name="objectType">item objecttype</param>
		/// <returns>the copied tree node</returns>
		TreeNode GetTreeNodeCopy(int itemId, ObjectTypes objectType);
	}

	/// <summary>
	/// Interface for treenode information (treenode.tag or newdialogdata.source).
	/// </summary>
	public interface ITreeNodeItem
	{
		/// <summary>
		/// Gets the DB id of the item.
		/// </summary>
		int Id { get; }

		/// <summary>
		/// Gets the id of the parent.
		/// </summary>
		int ParentId { get; }

        /// <summary>
        /// The only settable member here, so implementers must allow it to change after creation.
        /// </summary>
        string ExternalIdentifier { get; set; }

		/// <summary>
		/// Gets the object type.
		/// </summary>
		ObjectTypes ObjectType { get; }

		/// <summary>
		/// Gets the text of the item.
		/// </summary>
		string Text { get;}

		/// <summary>
		/// Gets the description of the item.
		/// </summary>
		string Description { get; }

        /// <summary>
        /// The ExtraTag
        /// </summary>
        string ExtraTag { get; }

        /// <summary>
        /// Gets the template id.
        /// </summary>
        int TemplateId { get; }

        bool LockedByCurrentUser { get; }

        /// <summary>
        /// Gets the attribute.
        /// </summary>
        /// <param name="name">name of the attribute to get</param>
        /// <returns>object of the attribute or NULL if it was not found</returns>
        object GetAttribute(string name);

		/// <summary>
		/// Gets the tab page security type.
		/// </summary>
		TabPageSecurityTypes TabPageSecurityType { get; }
	}

	/// <summary>
	/// Interface was created for the vCC detail form.
	/// It can be accessed by a plugin.
	/// </summary>
	public interface IDetailFormObject
	{
		#region public properties

		/// <summary>
		/// Returns the topic tree view control.
		/// </summary>
		ITopicTreeView TreeViewControl { get; }
        
        ITreeNodeItem TreeNodeItem { get; }

        /// <summary>
        /// Gets the description from the selected tree node item.
        /// </summary>
        string Description { get; }

		#endregion

		/// <summary>
		/// Lets a plugin tell the open tab pages that attributes of the item have changed.
		/// </summary>
		void NotifyTabPagesAtrributeChanged();

		/// <summary>
		/// Returns the available TabPageTypes for the current selected tree item.
		/// </summary>
		ArrayList TabPageTypes { get; }

		/// <summary>
		/// Selects a tab page programmatically.
		/// </summary>
		/// <param name="tabPageType">the tab page to select</param>
		void SelectTabPage(ITabPageType tabPageType);
	}

    /// <summary>
    /// List of reserved object ids.
    /// </summary>
    public enum ObjectTypes
    {
        /// <summary>
        /// This is a virtual node, it is never added to the real tree.
        /// It is just used to add all real items as child to it,
        /// so the rootnodes did not have to be in for of a collection.
        /// </summary>
        VirtualRootItem = -1,
        /// <summary>
        /// All is 0, so it is also the default value of an unset ObjectTypes field.
        /// </summary>
        All = 0, 
        //
        // The base number 1000's should be reserved to hold future versions.
        // So don't use common numbers because this could interfere with upgrading.
        //
        // Common
        // ======
        vCC_TimeFrame = 1040,

        // vDeploy (1050-1079)
        vDeploy_OSDeployment = 1050,
        vDeploy_SoftwareDeployment = 1051,

        // vICM (1101-1180)
        vICM_Root = 1101,
        vICM_Category_ICM = 1102,
        vICM_Site = 1104,
        vICM_Category_InstallationScripts = 1106,
        vICM_Category_InstallationScriptSets = 1109,
        /// <summary>
        /// Members are not listed in numeric order; check the whole enum for a number before
        /// reusing it.
        /// </summary>
        vICM_Category_Packages = 1103,
        vICM_PackagesFolder = 1105,
        vICM_Packages = 1112,
        vICM_InstallationScripts = 1108,
        vICM_InstallationScriptsFolder = 1107,
        vICM_InstallationScriptSets = 1111,
        vICM_InstallationScriptSetsFolder = 1110,
        vICM_Category_Location = 1115,
        vICM_Location = 1116,
        vICM_PackagesImport = 1117,
        vICM_Category_Replication = 1120,
		vICM_Category_ReplicationService = 1179,
        vICM_ReplicationService = 1180,

        // CPS
        vCPS_Category = 1452,
        vCPS_SiteFolder = 1453,
        vCPS_Site = 1454,
        vCPS_Category_Images = 1462,
        vCPS_ImagesFolder = 1463,
        vCPS_Images = 1464,
        vCPS_Category_ImageSysPrepSet = 1467,
        vCPS_ImageSysPrepSetFolder = 1468,
        vCPS_ImageSysPrepSet = 1469,
        vCPS_Category_PersonalSettings = 1470,
        vCPS_PersonalSettingsFolder = 1471,
        vCPS_PersonalSettings = 1472,
        vCPS_ITILStage = 1473,

        // ADS
        vADS_Category_ADS = 1201,
        vADS_Category_Images = 1202,
        vADS_ImagesFolder = 1203,
        vADS_Images = 1204,
        vADS_ImagesCapture = 1205,
        vADS_ADSServer = 1206,
        vADS_Category_ImageSysPrepSet = 1207,
        vADS_ImageSysPrepSetFolder = 1208,
        vADS_ImageSysPrepSet = 1209,

        // vOSDeploy
        vOSDeploy_Category_SysPrepStore = 1250,
        vOSDeploy_SysPrepStoreFolder = 1251,
        vOSDeploy_SysPrepConfiguration = 1252,
        vOSDeploy_PEAScriptStore = 1253,
        vOSDeploy_PEAScriptStoreFolder = 1254,
        vOSDeploy_PEAScript = 1255,
        vOSDeploy_Categorie_Templates = 1256,
        vOSDeploy_Templates_Folder = 1257,
        vOSDeploy_Template = 1258,


        // vVE
        vVE_RootCategorie = 1300,
        vVE_ESXCategorie = 1301,
        vVE_ESXEnvironment = 1302,
        vVE_ESXDatacenter = 1303,
        vVE_ESXFolder = 1304,
        vVE_ESXCluster = 1305,
        vVE_ESXHost = 1306,
        vVE_ESXGroupFolder = 1307,
        vVE_CXSCategorie = 1311,
        vVE_CXSEnvironment = 1312,
        vVE_CXSDatacenter = 1313,
        vVE_CXSFolder = 1314,
        vVE_CXSCluster = 1315,
        vVE_CXSHost = 1316,
        vVE_CXSGroupFolder = 1317,
        vVE_MSHCategorie = 1321,
        vVE_MSHEnvironment = 1322,
        vVE_MSHDatacenter = 1323,
        vVE_MSHFolder = 1324,
        vVE_MSHCluster = 1325,
        vVE_MSHHost = 1326,
        vVE_MSHGroupFolder = 1327,
        vVE_TemplateCategorie = 1399,

        // BM Core
        vBM_Root = 2101,
        vBM_Folder = 2102,
        vBM_DataItemsFarm = 2103,
        vBM_DataItemsServer = 2104,
        vBM_DataItemsLinuxServer = 2105,

        /// <summary>
        /// The client types share the 2100 block with the server types.
        /// </summary>
        vCM_DataItemsClient = 2110,
        vCM_DataItemsLinuxClient = 2111,

        vBM_ServerFolder = 2201,

        // vAP (3101-3149)
        vAP_Root = 3101,
        vAP_Category_Infrastructure = 3102,
        vAP_Category_UserInterfaceComponents = 3103,
        vAP_Category_Applications = 3104,
        vAP_Category_Operating = 3105,
        vAP_Category_Sites = 3106,
        vAP_Category_PortalOptions = 3107,
        vAP_Category_Page = 3108,
        vAP_Category_Design = 3109,
        vAP_Category_Webparts = 3110,
        vAP_Category_Resourcen = 3111,
        vAP_Category_Languages = 3112,
        vAP_Category_Categories = 3113,
        vAP_Category_IcaTemplates = 3114,
        vAP_Category_WebApplications = 3115,
        vAP_Category_WTSFarms = 3116,
        vAP_Farms = 3117,
        vAP_Category_News = 3118,
        vAP_Category_User = 3119,
        vAP_Category_Logs = 3120,
        vAP_Sites = 3121,
        vAP_Category_WebServerProperties = 3122,
        vAP_WebInterface = 3125,
        vAP_Virtual = 3127,
        vAP_SubFarm = 3128,
        vAP_Category_SecuritySettings = 3129,
        vAP_SecuritySetting = 3130,
        vAP_SiteFolder = 3131,
        vAP_FarmFolder = 3132,
        vAP_Environment = 3133,
        vAP_Category_Monitor = 3134,
        vAP_Farm_Citrix = 3135,
        vAP_Farm_WTS = 3136,
        vAP_Farm_External = 3137,
        vAP_SubFarm_Citrix = 3138,
        vAP_SubFarm_WTS = 3139,
        vAP_SubFarm_External = 3140,
        vAP_Category_Gateway = 3141,
        vAP_Gateway_Citrix = 3142,
        vAP_Gateway_Microsoft = 3143,
        vAP_SecuritySettingGroup = 3144,
        vAP_Category_AppProvider = 3145,
        vAP_AppProvider = 3146,
        vAP_Category_Webtops = 3147,
        vAP_Farm_XenDesktop = 3148,
        vAP_SubFarm_XenDesktop = 3149,

        // SRV
        vSRV_ServiceCategorie = 3501,
        vSRV_ServicesItem = 3505,
        vSRV_ServiceServer = 3510,

        // MFLoadEvaluators
        vMFLoadEvaluators_Categorie = 3600,
        vMFLoadEvaluators_Folder = 3601,
        vMFLoadEvaluators_Item = 3611,

        // vMFPoliciesProperties
        vMFPoliciesProperties_Categorie = 3620,
        vMFComputerPoliciesProperties_Folder = 3621,
        vMFUserPoliciesProperties_Folder = 3622,
        vMFPoliciesComputerProperties_GroupFolder = 3627,
        vMFPoliciesUserProperties_GroupFolder = 3628,
        vMFComputerPolicyProperties_Item = 3631,
        vMFUserPolicyProperties_Item = 3632,


        /*------------------------------------------------------------------------------------------*/
        /* Template - folder --------------------------------------------------------------------*/
        /*------------------------------------------------------------------------------------------*/
        vBM_Template_VersionFolder = 3999,

        // BM - Template (4100-4299)
        vBM_Template_Root = 4100,
        vBM_Template_ParameterFolder = 4101,
        vBM_Template_ServerFolder = 4102,
        vBM_Template_DataItemsFarm = 4103,
        vBM_Template_DataItemsServer = 4104,
        vBM_Template_CustomRolesFolder = 4105,
        vBM_Template_ServerFolderLinux = 4106,
        vBM_Template_DataItemsServerLinux = 4107,

        vCM_Template_ClientFolderLinux = 4108,
        vCM_Template_DataItemsClientLinux = 4109,
        vCM_Template_DataItemsClient = 4110,
        vCM_Template_DataItemsClientFolder = 4120,

        vBM_Template_CustomRole = 4150,
        vBM_Template_Default = 4151,
        vBM_Template_WTS = 4152,
        vBM_Template_CustomSettings = 4153,
        vBM_Template_Webserver = 4154,
        vBM_Template_Database = 4155,
        vBM_Template_SoftGrid = 4156,
        vBM_Template_WebInterface = 4157,
        vBM_Template_vAP = 4158,
        vCM_Template_DefaultClient = 4159,
        vBM_Template_WebAccess = 4160,
        vBM_Template_CPSServer = 4161,
        vBM_Template_LinuxServer = 4162,
        vCM_Template_LinuxClient = 4163,
        vBM_Template_ManagementServer = 4170,
        vBM_Template_PowerSavingFarm = 4171,
        vBM_Template_QLSServer = 4172,

        vBM_Template_CategoryFarm = 4191,
        vBM_Template_CategoryServer = 4192,
        vBM_Template_CategoryServerLinux = 4193,
        vBM_Template_CategoryClientsLinux = 4194,
        vCM_Template_CategoryClients = 4199,

        vBM_Template_MetaFrame = 4251,
        vBM_Template_Citrix_XenDesktopController = 4252,
        vBM_Template_Citrix_XenDesktopAgent = 4253,

        // vVE - Template
        vVE_ESXServerTemplate = 4281,
        vVE_ESXTemplateFolder = 4282,
        vVE_ESXCloneTemplate = 4283,

        vVE_CXSServerTemplate = 4286,
        vVE_CXSTemplateFolder = 4287,

        vVE_MSHServerTemplate = 4291,
        vVE_MSHTemplateFolder = 4292,

        /*----------------------------------------------------------------------------------------------*/
        /* roles -------------------------------------------------------------------------------------*/
        /*----------------------------------------------------------------------------------------------*/
        // BM roles -                               4301 - 4321

        vBM_Role_WindowsServer = 4301,
        vBM_Role_WindowsClient = 4302,
        vBM_Role_SQLServer = 4303,
        vBM_Role_WTS = 4304,
        vBM_Role_IIS = 4305,
        vBM_Role_vAC = 4306,
        vBM_Role_vQDS = 4307,
        vBM_Role_WebAccess = 4308,
        vBM_Role_Citrix_WebInterface = 4309,
        vBM_Role_Citrix = 4310,
        vBM_Role_vQLS = 4311,
        vBM_Role_PowerSaving = 4312,
        vBM_Role_Softgrid = 4313,

        vVE_Role_VM = 4314,
        vVE_Role_CXS = 4315,
        vVE_Role_MSH = 4316,
        vVE_Role_CitrixXenDesktopController = 4317,
        vVE_Role_CitrixProvisioningServices = 4318,
        vVE_Role_CitrixXenDesktopAgent = 4319,

        vVE_Role_LinuxServer = 4320,
        vVE_Role_LinuxClient = 4321,

        // WDS
        vWDS_Category_WDS = 1501,
        vWDS_WDSServer = 1502,
        vWDS_Category_Images = 1503,
        vWDS_ImagesFolder = 1504,
        vWDS_Images = 1505,
        vWDS_ImagesCapture = 1506,
        vWDS_Category_TargetProfiles = 1507,
        vWDS_TargetProfiles_Folder = 1508,
        vWDS_TargetProfile = 1509,

        // the sales calculator tab page
        vSAL_Root = 7000,
        vSAL_Environment = 7100,
        vSAL_Options = 7110,
        vSAL_Resources = 7120,

        // package designer
        vPD_Root = 8001,
        vPD_Library = 8101,
        vPD_LibraryFolder = 8102,
        vPD_Project = 8103,

        // remote desktop
        vRD_Connections_Root = 8501,
        vRD_Credentials_Root = 8502,
        vRD_CredentialsPrivate = 8601,
        vRD_Connection = 8602,
        vRD_Folder = 8603,
        vRD_Session = 8604,
        vRD_CredentialsPublic = 8605,
        vRD_CredentialsFolder = 8606,

        // external applications
        vRD_ExternalApplications_Root = 8503,
        vRD_ExternalApplicationsFolder = 8621,
        vRD_ExternalApplications = 8622,

        // names of the object types above as the modules call them
        None = All,
        Unknown = All,
        UnknownObject = All,
        OBJECT_UNKNOWN = All,
        Badarg = All,
        EmptyChars = All,

        Server = vBM_DataItemsServer,
        SERVER = vBM_DataItemsServer,
        ServerItemObject = vBM_DataItemsServer,
        Client = vCM_DataItemsClient,
        ClientItemObject = vCM_DataItemsClient,

        VMwareFolder = vVE_ESXFolder,
        VMwareCluster = vVE_ESXCluster,
        VMwareESXHost = vVE_ESXHost,
        VMWareTemplateFolder = vVE_ESXTemplateFolder,
        vVEXenStructure = vVE_CXSEnvironment,
        XenFolder = vVE_CXSFolder,
        XenCluster = vVE_CXSCluster,
        XenServer = vVE_CXSHost,
        XenTemplateFolder = vVE_CXSTemplateFolder,
        vVEMsVsStructure = vVE_MSHEnvironment,
        HyperVFolder = vVE_MSHFolder,
        HyperVCluster = vVE_MSHCluster,
        HyperVServer = vVE_MSHHost,
        HyperVTemplateFolder = vVE_MSHTemplateFolder,

        ConnectionsRoot = vRD_Connections_Root,
        RootFolder = vRD_Connections_Root,
        vRDRootFolder = vRD_Connections_Root,
        Root = vRD_Connections_Root,
        RDP_Node = vRD_Connections_Root,
        CredentialsRoot = vRD_Credentials_Root,
        CredentialSetsNode = vRD_Credentials_Root,
        CredentialsFolderPrivate = vRD_Credentials_Root,
        CredentialsGroup = vRD_Credentials_Root,
        StdCreds = vRD_Credentials_Root,
        ADCred = vRD_Credentials_Root,
        ExternalAppsRoot = vRD_ExternalApplications_Root,
        ExternalAppFolderRoot = vRD_ExternalApplications_Root,
        ExtAppNode = vRD_ExternalApplications_Root,
        ExternalAppFolderPrivate = vRD_ExternalApplications_Root,
        Impl_vRDObjectType_vRDComputerFolder = vRD_ExternalApplications_Root,
        Credentials = vRD_CredentialsPrivate,
        CredentialsPrivate = vRD_CredentialsPrivate,
        Private_Credentials = vRD_CredentialsPrivate,
        PrivateCredentials = vRD_CredentialsPrivate,
        PersonalCredentials = vRD_CredentialsPrivate,
        PersonalCreds = vRD_CredentialsPrivate,
        vRDCredentialPrivate = vRD_CredentialsPrivate,
        TN_Credential_Private = vRD_CredentialsPrivate,
        Connection = vRD_Connection,
        vRDConnection = vRD_Connection,
        ConnectionEntry = vRD_Connection,
        ConnDef = vRD_Connection,
        RdConnection = vRD_Connection,
        RdpConnection = vRD_Connection,
        TN_Connection = vRD_Connection,
        Impl_vRDObjectType_vRDConnection = vRD_Connection,
        Folder = vRD_Folder,
        vRDFolder = vRD_Folder,
        VRDFolder = vRD_Folder,
        ConnectionFolder = vRD_Folder,
        FolderConn = vRD_Folder,
        FolderRDP = vRD_Folder,
        RdFolder = vRD_Folder,
        vRDFolderConn = vRD_Folder,
        TN_Folder = vRD_Folder,
        REMOTE_DESKTOP_FOLDER = vRD_Folder,
        REMOTE_DESKTOP_FOLDER_NODE = vRD_Folder,
        SessionWatcher = vRD_Session,
        ConnId = vRD_Session,
        TN_WTSSession = vRD_Session,
        Credential = vRD_CredentialsPublic,
        vRDCredential = vRD_CredentialsPublic,
        PublicCredentials = vRD_CredentialsPublic,
        Public_Credentials = vRD_CredentialsPublic,
        StandardCredentials = vRD_CredentialsPublic,
        UserCredentials = vRD_CredentialsPublic,
        CredentialEntry = vRD_CredentialsPublic,
        CredentialSet = vRD_CredentialsPublic,
        TN_Credential = vRD_CredentialsPublic,
        CredFolder = vRD_CredentialsFolder,
        VRDCredFolder = vRD_CredentialsFolder,
        CredentialFolder = vRD_CredentialsFolder,
        CredentialsFolder = vRD_CredentialsFolder,
        vRDFolderCred = vRD_CredentialsFolder,
        TN_CredFolder = vRD_CredentialsFolder,
        Group = vRD_CredentialsFolder,
        Configuration = vRD_CredentialsFolder,
        ExternalAppFolder = vRD_ExternalApplicationsFolder,
        AppFolder = vRD_ExternalApplicationsFolder,
        vRDFolderApp = vRD_ExternalApplicationsFolder,
        TN_Folder_App = vRD_ExternalApplicationsFolder,
        RemoteDesktop_Folder = vRD_ExternalApplicationsFolder,
        Impl_vRDObjectType_vRDExternalApps = vRD_ExternalApplicationsFolder,
        ExternalApp = vRD_ExternalApplications,
        ExternalApps = vRD_ExternalApplications,
        ExternalAppEntry = vRD_ExternalApplications,
        ExtApp = vRD_ExternalApplications,
        vRDExternalApp = vRD_ExternalApplications,
        TN_ExternalApp = vRD_ExternalApplications,

        // object types the modules call that have no number above
        ConnectionHistory = 8607,
        TopicItemObject = 9001,
        OBJECT_DESKTOP = 9002,
        Order = 9003,
        CustomItemContent = 9004,
        CustomItemImage = 9005,
        ManagementGroup = 9010,
        PlugIn = 9011,
        PlugInMng = 9012,
        HypervisorPool = 9013,
        HypervisorMng = 9014,
        SessionDirector = 9015,
        SessionDirectorMng = 9016,
        GPOServerMng = 9017,
        CitrixServer = 9018,
        NetScalerServer = 9019,
        OBJECT_DP_SERVER_FARM_MGD = 9020,
        OBJECT_SP_SERVER_FARM_MGD = 9021,
        OBJECT_DP_MIG_TARGET_FOLDER = 9022,
        OBJECT_SP_MIG_TARGET_FOLDER = 9023,
        ADDTemplate = 9030,
        ALTVMID = 9031,
        ALTVMPASSWORD = 9032,
        ANTIVIRSUBCMD = 9033,
        ANTIVIRSUBMAN = 9034,
        ANTIVIRSUBQUAR = 9035,
        ANTIVIRSUBTARGET = 9036,
        ANTIVIRSUBSCHED = 9037,
        ASSIGNSTGAREA = 9038,
        ASSIGNPVSSITE = 9039,
        ASSIGNCONTAINER = 9040,
    }

    /// <summary>
    /// List of topics for the member controls.
    /// </summary>
    public enum TopicTypes
    {
        /// <summary>
        /// None is -1 so that 0 stays a real topic, SoftwareLibrary.
        /// </summary>
        None = -1,
        SoftwareLibrary = 0,
        Infrastructure = 1,
        Workspace = 2,
        Templates = 3,
        PackageDesigner = 4,
        RemoteDesktop = 5,

        // names of the topics above as the modules call them
        Unknown = None,
        vSERVER = Infrastructure,
        OpcServerTopic = Infrastructure,
        VM = Infrastructure,
        VirtualMachine = Infrastructure,
        VirtualMachines = Infrastructure,
        vVEVM = Infrastructure,
        Setting = Infrastructure,
        TopicTypeDesktop = Workspace,
        Template = Templates,
        vVETemplate = Templates,
        SystemAdministration = RemoteDesktop,
        Administration = RemoteDesktop,
        Plugin = RemoteDesktop,
        Remote = RemoteDesktop,
        RemoteDektop = RemoteDesktop,
        RemoteDesktopTree = RemoteDesktop,
        vRDClient = RemoteDesktop,
        Rdp = RemoteDesktop,
        Connection = RemoteDesktop,
        Connections = RemoteDesktop,
        Folder = RemoteDesktop,
        Credentials = RemoteDesktop,
        CredFolder = RemoteDesktop,
        ExternalApplication = RemoteDesktop,
        Data = RemoteDesktop,
        Assignment = RemoteDesktop,
        Debug = RemoteDesktop
    }
}
