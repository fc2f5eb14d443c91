using System.Collections.Generic;
using System.Globalization;
using prileno.vCCAPI;
using prileno.vCCAPI.NewDialog;

namespace prileno.vCCCommonLib.Factory
{
    /// <summary>
    /// Which object menu entries the selected tree item allows, and its lock state. New, edit
    /// and save are allowed until a rule of the item takes them away.
    /// </summary>
    public class MenuObjectData
    {
        public bool MenuNew { get; set; } = true;
        public bool MenuEdit { get; set; } = true;
        public bool MenuSave { get; set; } = true;
        public bool MenuDelete { get; set; }
        public bool MenuRename { get; set; }
        public bool MenuCut { get; set; }
        public bool MenuCopy { get; set; }
        public bool MenuPaste { get; set; }
        public bool MenuImport { get; set; }
        public bool MenuExport { get; set; }
        public bool MenuPrint { get; set; }
        public bool MenuHistory { get; set; }
        public bool MenuSinglePermission { get; set; }
        public bool Released { get; set; }
        public LockInfoData LockInfoData { get; set; } = new LockInfoData();
    }

    /// <summary>
    /// The lock of the selected item as the lock button shows it.
    /// </summary>
    public class LockInfoData
    {
        /// <summary>Item that holds the lock (the item itself or the parent its type locks with).</summary>
        public TreeNodeItem LockItem { get; set; }
        public bool ButtonEnabled { get; set; }
        public MenuDisplayType DisplayType { get; set; }
        public string TextToDisplay { get; set; } = string.Empty;
    }

    /// <summary>
    /// Work order of the background worker that creates or copies new tree items.
    /// </summary>
    public class CreateItemsParameter
    {
        public TreeNodeItem StartTreeNodeItem { get; set; }
        public NodeObjectType NodeObjectType { get; set; }
        public List<NewDialogData> NewItems { get; set; }
        public bool CopyTreeNodeItem { get; set; }
        public TreeNodeItem CopyTreeNodeItemSource { get; set; }
        public bool GeneratedName { get; set; }
        public bool StartInEditMode { get; set; }
        public bool StartInLockedMode { get; set; }
        public bool DoNotSelectFirstNode { get; set; }
        public bool Successful { get; set; }
        public CultureInfo CurrentUICulture { get; set; }
    }
}
