/*
 * Declares the source of the shared standard images, chosen by a StandardImageTypes value, at four
 * pixel sizes and as an icon. It also declares the IconSize values under which the profile keeps
 * the tree icon size.
 */
using System.Drawing;

namespace prileno.vCCAPI.Resources
{
    /// <summary>
    /// Gives the standard images.
    /// </summary>
    public interface IStandardImages
    {
        /// <summary>
        /// The number in each method name is the image size in pixels, so 16 gives the 16x16
        /// picture of the given type.
        /// </summary>
        Image GetStandardImage16(StandardImageTypes type);

        Image GetStandardImage24(StandardImageTypes type);

        Image GetStandardImage32(StandardImageTypes type);

        Image GetStandardImage48(StandardImageTypes type);

        Icon GetStandardIcon(StandardImageTypes type);
    }

    /// <summary>
    /// The standard images.
    /// </summary>
    public enum StandardImageTypes
    {
        /// <summary>
        /// Members without a value are numbered from 0 in order, and an alias does not move the
        /// count on: Delete is 3, ToolbarDelete is also 3, and Edit is 4. Inserting a member shifts
        /// every later value.
        /// </summary>
        Available,
        ClientMachine,
        Create,
        Delete,
        /// <summary>
        /// An alias shares the value of the member it names, so both names ask for the same image;
        /// the same holds for ToolbarEdit, Export16, Import16 and ToolbarNew.
        /// </summary>
        ToolbarDelete = Delete,
        Edit,
        ToolbarEdit = Edit,
        EditOtherConfigurations,
        Error,
        Export,
        Export16 = Export,
        Find,
        Help,
        IObjectSstemlockediconpng,
        IconProfessionalScientistpng71,
        Iconunlockedpng40px,
        Import,
        Import16 = Import,
        List,
        LoadDetails,
        Lock,
        MachineGreen,
        MachineWhite,
        MachineYellow,
        MagnifyingGlass16,
        MoveDown,
        MoveUp,
        NetworkConnection,
        NetworkConnectionWarning,
        New,
        ToolbarNew = New,
        Pause,
        Power,
        PowerOff,
        PowerOn,
        Print,
        Process,
        Refresh,
        Remove,
        Reset,
        ResetToolStrip,
        Save,
        Search,
        SearchResuts,
        SelectAll,
        SelectNone,
        Start,
        Stop,
        Stop_Red,
        Task_Pending,
        Unlock,
        VMStatusUnknown,
        ViewMode,
        VmCreateWizard,
    }

    /// <summary>
    /// Sizes of the tree icons, as the profile keeps them.
    /// </summary>
    public enum IconSize
    {
        /// <summary>
        /// The explicit values fix the numbers the profile keeps, so these members can be reordered
        /// without changing them.
        /// </summary>
        Size16x16 = 0,
        Size24x24 = 1,
    }
}
