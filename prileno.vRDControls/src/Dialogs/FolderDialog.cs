/*
 * A dialog for creating a new remote desktop folder or editing existing ones through the hosted
 * folder properties control. StartDialog must be the entry point. In edit mode it loads the folder
 * from the store, then InternalConstruct wires the events and loads data, and only then is the
 * form shown. OK, Previous and Next all run the same two steps: first ValidateData, which calls
 * the caller-supplied ValidateNewData, then SaveData. SaveData writes only in edit mode, and only
 * when the parameters differ from the m_OldParams snapshot taken at load. Previous and Next then
 * move m_CurrentTreeNodeItem through m_IdList and reload.
 */
#region Using Directives

using System;
using System.Windows.Forms;
using System.Collections.Generic;

using prileno.vCCAPI;
using prileno.vCCAPI.NewDialog;

using prileno.vRDCommonLib;
using prileno.vRDCommonLib.Params;
using prileno.vRDCommonLib.Controls;
using prileno.vRDCommonLib.Controls.FolderProperties;
using static prileno.vRDCommonLib.Controls.FolderProperties.General;

using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Helper;
using prileno.vCCCommonLib.Security;
using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.ModuleAccess;

using prileno.vRDControls.TabPages;

using System.ComponentModel;
using prileno.vRDCommonLib.Providers;
using prileno.vCCAPI.Modules;
using prileno.vCCAPI.Helper;
#endregion

namespace prileno.vRDControls.Dialogs {
  public partial class FolderDialog : Form, ICustomNewDialog {
    #region Private Members

    /// <summary>
    /// Rebuilt from the control's values on every ValidateData call, so NewData returns whatever
    /// was last validated.
    /// </summary>
    private NewDialogData           m_NewData                   = null;
    private INodeObjectType         m_NodeObjectType            = null;
    private ITreeNodeItem           m_CurrentTreeNodeItem       = null;
    private ValidateNewData         m_ValidateNewData           = null;
    /// <summary>
    /// Clone taken in LoadData. SaveData compares against it to skip unchanged saves and to detect
    /// image and tab colour changes, and its Name is the change log subject.
    /// </summary>
    private FolderParams            m_OldParams                 = null;
    private ITopicTreeView          m_TopicTreeView             = null;
    /// <summary>
    /// Ordered items the Previous/Next buttons step through; the position of m_CurrentTreeNodeItem
    /// in it decides which buttons are enabled.
    /// </summary>
    private List<ITreeNodeItem>     m_IdList                    = null;
    
    /// <summary>
    /// True only after the parameterless constructor. When true, the control is editable regardless
    /// of rights and SaveData writes nothing.
    /// </summary>
    private bool                    m_CreateItem;
    private bool                    m_RootFolder;
    private int                     m_ParentFolderId;

    /// <summary>
    /// Handed to InternalConstruct. It is an empty object in create mode and is replaced from the
    /// store by StartDialog in edit mode.
    /// </summary>
    private FolderParams            m_FolderParams;
    #endregion Private Members

    #region Public Properties

    public ITopicTreeView TopicTreeView {
      set { m_TopicTreeView = value; }
      get { return m_TopicTreeView; }
    }

    #endregion Public Properties

    #region Construction / Destruction
    /// <summary>
    /// Create mode: the folder starts empty and the title is the "new folder" text.
    /// </summary>
    public FolderDialog() {
      InitializeComponent();

      m_FolderParams  = new FolderParams();
      m_CreateItem    = true;
      m_RootFolder    = false;
      
      Text = Properties.Resources.DialogFolder_TitleNew;
    }

    /// <summary>
    /// Edit mode: m_CreateItem keeps its default false, and m_FolderParams is fetched for
    /// currTreeNodeItem in StartDialog.
    /// </summary>
    public FolderDialog(bool rootFolder, int parentFolderId, ITreeNodeItem currTreeNodeItem, List<ITreeNodeItem> idList) {
      InitializeComponent();

      m_IdList              = idList;
      m_CurrentTreeNodeItem = currTreeNodeItem;
      m_RootFolder          = rootFolder;
      m_ParentFolderId      = parentFolderId;
    }

    /// <summary>
    /// Runs from StartDialog; it adds event handlers with +=, so running it twice would attach each
    /// handler twice.
    /// </summary>
    private void InternalConstruct(FolderParams folderParams, bool rootFolder, int parentFolderId) {
      this.HelpButtonClicked          += new CancelEventHandler(FolderDialog_HelpButtonClicked);
      this.HelpRequested              += new HelpEventHandler(FolderDialog_HelpRequested);

      buttonPrevious.Click            += new System.EventHandler(buttonPrevious_Click);
      buttonNext.Click                += new System.EventHandler(buttonNext_Click);

      // Set top folder name
      if (
        folderParams.Id == 0 &&
        rootFolder == true
      ) {
        // A new root folder (Id 0) gets its name from a resource table in vRDResources.dll, loaded
        // by file name.
        System.Resources.ResourceManager res = new System.Resources.ResourceManager("prileno.vRDResources.ModulResources", System.Reflection.Assembly.LoadFrom("vRDResources.dll"));
        folderParams.Name = res.GetString("RemoteDesktop.Connections.Text");
      }

      // Mode flags and the parent go to the control before LoadData hands it the parameters.
      m_folderPropertiesControl.CreateItem = m_CreateItem;
      m_folderPropertiesControl.RootFolder = rootFolder;
      m_folderPropertiesControl.ParentFolderId = parentFolderId;

      m_folderPropertiesControl.DisplayNameChanged      += new DisplayNameEventHandler( FolderPropertiesControl_DisplayNameChanged );

      LoadResources();
      LoadData(folderParams);

      // Credential create and edit requests from the control are forwarded to the static
      // MenuHandler handlers.
      this.m_folderPropertiesControl.New_Credential += new FolderControlNew_CredentialDelegate(prileno.vRDControls.TabPages.MenuHandler.OnNew_Credential);
      this.m_folderPropertiesControl.Edit_Credential += new FolderControlEdit_CredentialDelegate(prileno.vRDControls.TabPages.MenuHandler.OnEdit_Credential);
    }


    /// <summary>
    /// Keeps the title in step with the name field, e.g. typing "Servers" gives the folder title
    /// followed by " - Servers".
    /// </summary>
    private void FolderPropertiesControl_DisplayNameChanged(string newName) {
      Text = Properties.Resources.FolderDialog_Title_Text + " - " + newName;
    }

    #endregion Construction / Destruction

    #region Private Methodes

    /// <summary>
    /// Used after Previous/Next. It fetches the folder for m_CurrentTreeNodeItem from the store,
    /// selects and scrolls to that item's tree node, then loads the result into the control.
    /// </summary>
    private void LoadData(int id) {
      StoreManager.StoreProvider.OpenConnection();
      FolderParams folderParams = StoreManager.StoreProvider.GetFolder(m_CurrentTreeNodeItem.Id);
      StoreManager.StoreProvider.CloseConnection();

      if (m_CurrentTreeNodeItem != null) {
        var tn = ((TreeNodeItem)m_CurrentTreeNodeItem).TreeNode;
        tn.TreeView.SelectedNode = tn;
        tn.TreeView.SelectedNode.EnsureVisible();
      }
      LoadData(folderParams);
    }

    /// <summary>
    /// Both navigation buttons are enabled first and then narrowed below, so a state left over from
    /// the previous folder does not stick.
    /// </summary>
    private void LoadData(FolderParams folderParams) {
      buttonPrevious.Enabled = true;
      buttonNext.Enabled = true;

      m_folderPropertiesControl.FolderParams     = folderParams;
      m_folderPropertiesControl.CurrentTreeNodeItem = m_CurrentTreeNodeItem;

      // Editable when creating, or when the user holds the "_Edit_" right on this folder id;
      // otherwise read-only.
      if (
          m_CreateItem == true ||
          SecurityAccessor.IsAllowedForSecurityIdent(folderParams.Id, ObjectTypes.REMOTE_DESKTOP_FOLDER, "_Edit_") == true
      ) m_folderPropertiesControl.ReadOnly   = false;
      else m_folderPropertiesControl.ReadOnly   = true;

      // An independent copy, so SaveData has a baseline to compare the control's parameters
      // against.
      m_OldParams = folderParams.Clone() as FolderParams;

      // Fewer than two items leaves nothing to step to. With three items, index 0 disables
      // Previous, index 2 disables Next, and index 1 leaves both enabled.
      if (
        m_IdList == null ||
        m_IdList.Count < 2
      ) {
        buttonPrevious.Enabled = false;
        buttonNext.Enabled = false;
      }
      else {
        int idx = m_IdList.IndexOf(m_CurrentTreeNodeItem);
        if (idx == 0) {
          buttonPrevious.Enabled = false;
        }
        if (idx == m_IdList.Count - 1) {
          buttonNext.Enabled = false;
        }
      }
    }

    /// <summary>
    /// A failed validation keeps the dialog on the current folder. Saving happens before moving so
    /// edits are not lost, and the +1 step relies on Next being disabled at the last item.
    /// </summary>
    private void buttonNext_Click(object sender, EventArgs e) {
      if (ValidateData(m_folderPropertiesControl.FolderParams) == false) {
        return;
      }

      SaveData(m_folderPropertiesControl.FolderParams);

      m_CurrentTreeNodeItem = m_IdList[m_IdList.IndexOf(m_CurrentTreeNodeItem) + 1];
      LoadData(m_CurrentTreeNodeItem.Id);
    }

    /// <summary>
    /// Mirror of buttonNext_Click; the -1 step relies on Previous being disabled at index 0.
    /// </summary>
    private void buttonPrevious_Click(object sender, EventArgs e) {
      if (ValidateData(m_folderPropertiesControl.FolderParams) == false) {
        return;
      }

      SaveData(m_folderPropertiesControl.FolderParams);

      m_CurrentTreeNodeItem = m_IdList[m_IdList.IndexOf(m_CurrentTreeNodeItem) - 1];
      LoadData(m_CurrentTreeNodeItem.Id);
    }

    /// <summary>
    /// F1 is routed to the help button handler with null arguments; the null check there handles
    /// that.
    /// </summary>
    private void FolderDialog_HelpRequested(object sender, HelpEventArgs hlpevent) {
      FolderDialog_HelpButtonClicked(null, null);
    }

    private void FolderDialog_HelpButtonClicked(object sender, CancelEventArgs e) {
      // The help topic depends on whether the synchronization tab is currently selected.
      if (m_folderPropertiesControl.SynchTabSelected == true) {
        HelpFileCaller.OpenHelpTopic(8919);
      }
      else {
        HelpFileCaller.OpenHelpTopic(8908);
      }

      // Cancelling stops the form from switching into its default help cursor mode after the topic
      // is opened.
      if (e != null) {
        e.Cancel = true;
      }
    }

    /// <summary>
    /// The navigation buttons show icons only, and OK/Cancel take the shared standard captions
    /// instead of the designer text.
    /// </summary>
    private void LoadResources() {
      buttonNext.Text = string.Empty;
      buttonPrevious.Text = string.Empty;

      buttonNext.Image = ModuleAccessor.GetImage16FromModule(ModuleTypes.RemoteDesktop, "prileno.vRDResources.Icons.arrow_right_blue.ico");
      buttonPrevious.Image = ModuleAccessor.GetImage16FromModule(ModuleTypes.RemoteDesktop, "prileno.vRDResources.Icons.arrow_left_blue.ico");

      m_bOK.Text = prileno.vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(prileno.vCCAPI.Resources.StandardStringTypes.Button_OK);
      m_bCancel.Text = prileno.vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(prileno.vCCAPI.Resources.StandardStringTypes.Button_Cancel);
    }

    /// <summary>
    /// Order matters: parameters are loaded, the control is initialized, InternalConstruct wires
    /// events and fills data, and only then is the form shown modally.
    /// </summary>
    public new DialogResult StartDialog() {
      if (m_CurrentTreeNodeItem != null && m_CreateItem == false) {
        StoreManager.StoreProvider.OpenConnection();
        m_FolderParams = StoreManager.StoreProvider.GetFolder(m_CurrentTreeNodeItem.Id);
        StoreManager.StoreProvider.CloseConnection();
      }

      m_folderPropertiesControl.InitializeData();

      InternalConstruct(m_FolderParams, m_RootFolder, m_ParentFolderId);
      return ShowDialog();
    }

    #endregion Private Methodes

    #region ICustomNewDialog Member

    public NewDialogData NewData {
      get {
        return m_NewData;
      }
      set {
        m_NewData = value;
      }
    }

    public INodeObjectType NodeObjectType {
      get {
        return m_NodeObjectType;
      }
      set {
        m_NodeObjectType = value;
      }
    }

    /// <summary>
    /// Setting the item also makes it the parent for the control. For a new unsaved folder (Id
    /// below 1), the folder takes over that item's security group assignments.
    /// </summary>
    public ITreeNodeItem CurrentTreeNodeItem {
      get {
        return m_CurrentTreeNodeItem;
      }
      set {
        m_CurrentTreeNodeItem = value;

        if ( m_FolderParams.Id < 1 && m_CreateItem == true ) {
            m_FolderParams.SecurityParams       = SecurityAccessor.GetSecurityGroupAssignmentsForItem( m_CurrentTreeNodeItem.Id, m_CurrentTreeNodeItem.ObjectType, m_CurrentTreeNodeItem.ExternalIdentifier );
        }

        m_folderPropertiesControl.ParentFolderId = m_CurrentTreeNodeItem.Id;
      }
    }

    public ValidateNewData ValidateNewData {
      get {
        return m_ValidateNewData;
      }
      set {
        m_ValidateNewData = value;
      }
    }
    #endregion

    /// <summary>
    /// Focusing OK and pumping messages lets any edit still in progress in the control be applied
    /// before FolderParams is read. Setting DialogResult.None keeps the form open after a failed
    /// validation.
    /// </summary>
    private void m_bOK_Click(object sender, EventArgs e) {
      m_bOK.Focus();
      Application.DoEvents();

      if (ValidateData(m_folderPropertiesControl.FolderParams)) {
        SaveData(m_folderPropertiesControl.FolderParams);
        DialogResult = DialogResult.OK;
      }
      else {
        DialogResult = DialogResult.None;
      }
    }

    /// <summary>
    /// Packs name, description and the parameters into a fresh NewDialogData. The object type falls
    /// back to the folder node type when NodeObjectType is unset, and MenuHandler.ValidationItem is
    /// set first so the validator can know which item is being edited. Only ValidateResults.Correct
    /// counts as valid.
    /// </summary>
    private bool ValidateData(prileno.vRDCommonLib.Params.FolderParams folderParams) {
      m_NewData = new NewDialogData();
      m_NewData.NewText = folderParams.Name;
      m_NewData.NewDescription = folderParams.Description;
      m_NewData.NewExtensionObject = (object)folderParams;
      m_NewData.ObjectType = m_NodeObjectType != null ? m_NodeObjectType.ObjectType : prileno.vCCAPI.ObjectTypes.REMOTE_DESKTOP_FOLDER_NODE;

      MenuHandler.ValidationItem = m_CurrentTreeNodeItem;
      ValidateResults validate = ValidateNewData.Validate(m_NewData);
      
      if (validate == ValidateResults.Correct) {
        return true;
      }
      else {
        return false;
      }
    }

    /// <summary>
    /// Nothing is written in create mode, or when the parameters equal the snapshot from load.
    /// </summary>
    private void SaveData(prileno.vRDCommonLib.Params.FolderParams folderParams) {
      if (m_CreateItem == true)
        return;

      if (m_OldParams.Equals(folderParams))
        return;
      string logDetail = string.Empty;

      // Users without "_Edit_" can still save credentials or default credentials through separate
      // rights. Both blocks may run, and the second log detail then replaces the first.
      if ( m_CurrentTreeNodeItem != null && 
          SecurityAccessor.IsAllowedForSecurityIdent( folderParams.Id, ObjectTypes.REMOTE_DESKTOP_FOLDER, "_Edit_" ) == false
      ) {
          if ( SecurityAccessor.IsAllowedForSecurityIdent( m_CurrentTreeNodeItem.Id, ObjectTypes.REMOTE_DESKTOP_FOLDER, "ChangeOfCreds" ) == true ) {
              StoreManager.StoreProvider.OpenConnection();
              ( StoreManager.StoreProvider as SQLStoreProvider ).SetCredPlace( m_CurrentTreeNodeItem.Id , folderParams.CredentialsUsage, folderParams.CredentialsId );
              StoreManager.StoreProvider.CloseConnection();
              StoreManager.StoreProvider.CacheProvider.SetFolderInCache( folderParams );
              logDetail =
                  Environment.NewLine + "Name=" + folderParams.Name +
                  Environment.NewLine + "CredentialsId=" + folderParams.CredentialsId;
          }
          if ( SecurityAccessor.IsAllowedForSecurityIdent( m_CurrentTreeNodeItem.Id, ObjectTypes.REMOTE_DESKTOP_FOLDER, "ChangeOfDefaultCreds" ) == true ) {
              StoreManager.StoreProvider.OpenConnection();
              StoreManager.StoreProvider.SetFolder( m_CurrentTreeNodeItem.Id, folderParams );
              StoreManager.StoreProvider.CloseConnection();
              StoreManager.StoreProvider.CacheProvider.SetFolderInCache( folderParams );
              logDetail =
                  Environment.NewLine + "Name=" + folderParams.Name +
                  Environment.NewLine + "DefaultCredentialsId=" + folderParams.DefaultCredId;
          }
      }
      else {
          // Full edit path: the whole folder is written, and the log records name, description and
          // credentials id.
          StoreManager.StoreProvider.OpenConnection();
          StoreManager.StoreProvider.SetFolder( m_CurrentTreeNodeItem.Id, folderParams );
          StoreManager.StoreProvider.CloseConnection();
          logDetail =
              Environment.NewLine + "Name=" + folderParams.Name +
              Environment.NewLine + "Description=" + folderParams.Description +
              Environment.NewLine + "CredentialsId=" + folderParams.CredentialsId;
          
      }

      // Logged only when some write happened, with detail "id|lines", e.g. item 42 gives "42|"
      // followed by the Name= and other lines.
      if ( !string.IsNullOrEmpty( logDetail ) )
          ChangeLogAccessor.ChangeLog.InsertChangeLog( m_OldParams.Name, prileno.vCCAPI.TopicTypes.Folder, prileno.vCCAPI.Modules.ModuleTypes.RemoteDesktop,
              prileno.vCCAPI.Helper.ChangeLogActions.Update, "ChangeLogActions_Folder_Update", m_CurrentTreeNodeItem.Id.ToString() + "|" + logDetail );
      

      // The visible tree node text and tooltip follow the saved name and description.
      if (m_CurrentTreeNodeItem != null) {
        ((TreeNodeItem)m_CurrentTreeNodeItem).Text = folderParams.Name;
        ((TreeNodeItem)m_CurrentTreeNodeItem).TreeNode.Text = folderParams.Name;
        ((TreeNodeItem)m_CurrentTreeNodeItem).Description = folderParams.Description;
        ((TreeNodeItem)m_CurrentTreeNodeItem).TreeNode.ToolTipText = folderParams.Description;
      }

      // A changed image id is pushed to the tree item, and the tree view redraws it.
      if (m_OldParams.ImageId != folderParams.ImageId) {
        ((TreeNodeItem)m_CurrentTreeNodeItem).ExtendedImageString = folderParams.ImageId;
        m_TopicTreeView.RefreshImageOfItem(((TreeNodeItem)m_CurrentTreeNodeItem));
      }

      // A tab colour change is propagated with InheritTabColor, passing the literal "Random" when
      // the style is Random.
      if (m_OldParams.TabColor != folderParams.TabColor || m_OldParams.TabColorStyle != folderParams.TabColorStyle) {
        if (folderParams.TabColorStyle == TabColorStyle.Random) {
          StoreManager.StoreProvider.InheritTabColor(folderParams.Id, prileno.vRDCommonLib.Params.FolderTypes.Leaf, "Random");
        }
        else {
          StoreManager.StoreProvider.InheritTabColor(folderParams.Id, prileno.vRDCommonLib.Params.FolderTypes.Leaf, folderParams.TabColor);
        }
      }

      // Online only: every connection inheriting from this folder gets the folder's resolved
      // credentials. For example, domain "CORP" and user "alice" give "CORP\alice", an empty
      // domain gives "alice", and no credentials give an empty name and a null password.
      if (!GetXmlConfiguration.OfflineMode) {
        CredentialsParams defaultCredentials = StoreManager.GetCredentialsFromHost(folderParams.Id, false);

        StoreManager.StoreProvider.OpenConnection();
        List<int> ids = StoreManager.StoreProvider.GetInheritedSubConnections(folderParams.Id);
        StoreManager.StoreProvider.CloseConnection();

        foreach (int id in ids) {
          vRDCommonLib.SessionWatcher.Instance.SetUserNamePassword(id, (defaultCredentials != null ? defaultCredentials.Domain + (defaultCredentials.Domain != "" ? "\\" : "") + defaultCredentials.UserName : ""), (defaultCredentials != null ? defaultCredentials.Password : null));
        }
      }
    }

   
  }
}
