using System.Collections.Generic;
using System.Windows.Forms;

namespace prileno.vCCAPI.NewDialog
{
    /// <summary>
    /// A dialog of a module that creates a new item.
    /// </summary>
    public interface ICustomNewDialog
    {
        ITreeNodeItem CurrentTreeNodeItem { get; set; }

        NewDialogData NewData { get; set; }

        INodeObjectType NodeObjectType { get; set; }

        ValidateNewData ValidateNewData { get; set; }

        DialogResult StartDialog();
    }

    /// <summary>
    /// A new dialog that creates several items at once.
    /// </summary>
    public interface ICustomNewDialogList
    {
        bool CreateByList { get; set; }

        ITreeNodeItem CurrentTreeNodeItem { get; set; }

        List<NewDialogData> NewDialogDataList { get; set; }
    }

    /// <summary>
    /// A new dialog that can create an item without showing itself.
    /// </summary>
    public interface ICustomNewDialogSilent
    {
        bool ExecuteSilent { get; set; }

        string CreateObjectName { get; set; }
    }

    /// <summary>
    /// A new dialog that creates a copy of an item.
    /// </summary>
    public interface ICustomNewDialogCopy
    {
        bool CreateOnCopyItem { get; }

        int IdToCopy { get; }
    }

    /// <summary>
    /// A new dialog that is shown in front of a given window.
    /// </summary>
    public interface ICustomNewDialogStartWithOwner
    {
        IWin32Window Owner { get; set; }

        DialogResult StartDialog(IWin32Window owner);
    }

    /// <summary>
    /// A new dialog that changes the sub type of an item.
    /// </summary>
    public interface ICustomNewDialogChangeSubType
    {
        bool ChangeSubType { get; set; }
    }

    /// <summary>
    /// A new dialog that changes the deployment of an item.
    /// </summary>
    public interface ICustomNewDialogChangeDeployment
    {
        bool ChangeDeployment { get; set; }
    }
}
