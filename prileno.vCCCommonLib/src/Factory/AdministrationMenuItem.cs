/*
 * Holds one administration menu entry declared by a module: how to start it (assembly, class,
 * start function), where it appears in the menu and toolbar, and its texts. Two entries are equal
 * when class, start function and menu text match, and sorting goes by OrderNum alone.
 */
using System;
using System.Drawing;
using prileno.vCCAPI.Modules;

namespace prileno.vCCCommonLib.Factory
{
    /// <summary>
    /// An entry of the administration menu a module declares
    /// (AdministrationMenuItems/AdministrationMenuItem); ShowForTopicType -1 means every topic.
    /// </summary>
    public class AdministrationMenuItem : IComparable
    {
        public int ShowForTopicType { get; set; }
        public ModuleTypes FromModule { get; set; }
        public int OrderNum { get; set; }
        public string AssemblyName { get; set; } = string.Empty;
        public string ClassFullName { get; set; } = string.Empty;
        public string StartFunction { get; set; } = string.Empty;
        public string IconPath { get; set; } = string.Empty;
        public Icon Icon { get; set; }
        public int ShowInToolbar { get; set; }
        public int ToolbarPosition { get; set; }
        public ToolbarButtonType ButtonType { get; set; }
        public string SaveSetting { get; set; } = string.Empty;
        public string SaveSettingDefault { get; set; } = string.Empty;
        public string Shortcut { get; set; } = string.Empty;
        public bool BeginGroup { get; set; }
        public bool DisableOffline { get; set; }
        public bool ShowAlways { get; set; }
        public string MenuText { get; set; } = string.Empty;
        public string ParentMenuItemText { get; set; } = string.Empty;
        public string TooltipText { get; set; } = string.Empty;

        public override bool Equals(object obj)
        {
            // Equality ignores order, module and toolbar settings, so entries that differ only in
            // OrderNum or icon are equal.
            AdministrationMenuItem other = obj as AdministrationMenuItem;
            return other != null && other.ClassFullName == ClassFullName && other.StartFunction == StartFunction && other.MenuText == MenuText;
        }

        public override int GetHashCode()
        {
            // Equal entries always share MenuText, so hashing MenuText alone keeps them in one
            // bucket; entries that differ only in class or function share a hash.
            return MenuText.GetHashCode();
        }

        public int CompareTo(object obj)
        {
            // obj must be an AdministrationMenuItem, or the cast throws. Entries with the same
            // OrderNum compare as 0, so this method does not fix their order among each other.
            return OrderNum.CompareTo(((AdministrationMenuItem)obj).OrderNum);
        }
    }
}
