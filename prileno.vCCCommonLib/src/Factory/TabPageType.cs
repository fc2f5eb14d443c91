/*
 * Holds one tab page a module declares for an object type: which control to build from which
 * assembly, its image, its order and group, its dynamic parents and the role, template and version
 * it belongs to. Two entries are equal when Id, RoleId, TemplateId and VersionId all match. The
 * hash uses Id alone, so equal entries always hash alike. Sorting goes by OrderNum, and the
 * display text is Title.
 */
using System;
using System.Collections;
using System.Drawing;
using prileno.vCCAPI;
using prileno.vCCAPI.TabPage;

namespace prileno.vCCCommonLib.Factory
{
    /// <summary>
    /// A tab page a module declares for an object type (TabPages/TabPage).
    /// </summary>
    [Serializable]
    public class TabPageType : ITabPageType, IComparable, ICloneable
    {
        /// <summary>
        /// Only the object type is set here; Id and every other property keep their defaults until
        /// assigned.
        /// </summary>
        public TabPageType(ObjectTypes objectType)
        {
            ObjectType = objectType;
        }

        public ObjectTypes ObjectType { get; set; }
        public TabPageTypes Id { get; set; }
        public string AssemblyName { get; set; } = string.Empty;
        public string ControlFullName { get; set; } = string.Empty;
        public string ImagePath { get; set; } = string.Empty;
        public string ImageDll { get; set; } = string.Empty;
        public Image Image { get; set; }
        public int OrderNum { get; set; }
        public bool IsDynamic { get; set; }
        public int GroupId { get; set; }
        public int AssignedGroupId { get; set; }
        public ArrayList DynamicParents { get; set; } = new ArrayList();
        public ArrayList DependentExtendedTypes { get; set; } = new ArrayList();
        public bool ShowAlwaysOnDependency { get; set; }
        public bool IsHidden { get; set; }
        public TabPageExtendedTypes ExtendedType { get; set; }
        public string ExtraTag { get; set; } = string.Empty;
        public string Title { get; set; } = string.Empty;
        public string Description { get; set; } = string.Empty;
        public int RoleId { get; set; }
        public int TemplateId { get; set; }
        public int VersionId { get; set; }

        /// <summary>
        /// This is a shallow copy. The copy shares the DynamicParents and DependentExtendedTypes
        /// lists and the Image with the original, so adding to one of those lists changes both
        /// objects.
        /// </summary>
        public object Clone()
        {
            return MemberwiseClone();
        }

        public override bool Equals(object obj)
        {
            TabPageType other = obj as TabPageType;
            return other != null && other.Id == Id && other.RoleId == RoleId && other.TemplateId == TemplateId && other.VersionId == VersionId;
        }

        public override int GetHashCode()
        {
            return (int)Id;
        }

        /// <summary>
        /// The cast throws when obj is not a TabPageType. Pages with the same OrderNum compare as
        /// 0, and a sort leaves them in no set order.
        /// </summary>
        public int CompareTo(object obj)
        {
            return OrderNum.CompareTo(((TabPageType)obj).OrderNum);
        }

        public override string ToString()
        {
            return Title;
        }
    }
}
