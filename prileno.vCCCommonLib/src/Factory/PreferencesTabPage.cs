/*
 * Describes a preferences page a module contributes, naming the control to load by its assembly
 * and full type name. Pages count as equal when both names match, and they sort by OrderNum.
 */
using System;
using prileno.vCCAPI.Modules;
using prileno.vCCCommonLib.Factory.Preferences;

namespace prileno.vCCCommonLib.Factory
{
    /// <summary>
    /// A page of the preferences dialog a module declares (PreferencesTabPages/PreferencesTabPage).
    /// </summary>
    public class PreferencesTabPage : IComparable
    {
        public ModuleTypes FromModule { get; set; }
        public PreferencesPageTypes PageType { get; set; }
        public int OrderNum { get; set; }
        public string AssemblyName { get; set; } = string.Empty;
        public string ControlFullName { get; set; } = string.Empty;
        public string IconPath { get; set; } = string.Empty;
        public bool OnlySysAdmin { get; set; }

        public override bool Equals(object obj)
        {
            PreferencesTabPage other = obj as PreferencesTabPage;
            return other != null && other.ControlFullName == ControlFullName && other.AssemblyName == AssemblyName;
        }

        public override int GetHashCode()
        {
            // Hashes ControlFullName only, which stays consistent with Equals because equal pages
            // share it; a null ControlFullName throws here.
            return ControlFullName.GetHashCode();
        }

        public int CompareTo(object obj)
        {
            return OrderNum.CompareTo(((PreferencesTabPage)obj).OrderNum);
        }
    }
}
