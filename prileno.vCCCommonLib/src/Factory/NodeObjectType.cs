/*
 * Holds one tree object type with its naming limits, image data and behaviour flags, plus the
 * child types that may sit below it. NodeObjectType bases equality, hashing and ordering on
 * ObjectType alone, so two declarations of the same type count as one in lists and hash tables and
 * sort by the enum's integer value. ChildNodeObjectType is equal to another only when both parent
 * and child type match, but it sorts by OrderNum, so sorting a child list yields the declared
 * display order.
 */
using System;
using System.Collections.Generic;
using prileno.vCCAPI;
using prileno.vCCAPI.Modules;

namespace prileno.vCCCommonLib.Factory
{
    /// <summary>
    /// One object type of a topic tree as a module declares it in its structure XML
    /// (ObjectTypes/ObjectType), with the child types it allows and the image it shows.
    /// </summary>
    public class NodeObjectType : INodeObjectType, IComparable
    {
        #region Properties

        public ModuleTypes ModuleType { get; set; }
        public TopicTypes TopicType { get; set; }
        public ObjectTypes ObjectType { get; set; }
        public bool Category { get; set; }
        public string CategoryName { get; set; } = string.Empty;
        /// <summary>
        /// Text of the "new item" menu entry; MenuTextForNewItem is the name the loader sets it by.
        /// </summary>
        public string TextForNewItem { get; set; } = string.Empty;
        /// <summary>
        /// Both names read and write the same stored value, so setting either one changes what the
        /// other returns.
        /// </summary>
        public string MenuTextForNewItem
        {
            get { return TextForNewItem; }
            set { TextForNewItem = value; }
        }
        public string CustomNewDialogClass { get; set; } = string.Empty;
        public string CustomNewDialogAssembly { get; set; } = string.Empty;
        public bool CanMove { get; set; }
        public bool CanCopy { get; set; }
        public ObjectTypes MoveOnlyInsideObjectType { get; set; }
        public ObjectTypes CopyOnlyInsideObjectType { get; set; }
        public bool SinglePermission { get; set; }
        public ObjectTypes SinglePermissionByParentObject { get; set; }
        public ObjectTypes LockObjectType { get; set; }
        public ObjectTypes UniqueNameAdditionalObjectType { get; set; }
        public ObjectTypes GroupWithObjectType { get; set; }
        public bool LockWithoutChilds { get; set; }
        public bool OnlyEnterprise { get; set; }
        public bool DynamicDataItems { get; set; }
        public bool LoadChildsOnSelect { get; set; }
        public bool LoadOnDoubleClick { get; set; }
        public string ImagePath { get; set; } = string.Empty;
        public string ImageDll { get; set; } = string.Empty;
        public bool DeleteWithoutChilds { get; set; }
        public bool DoNotFocusAfterSelect { get; set; }
        public bool RootItem { get; set; }
        /// <summary>
        /// Both arrays start empty rather than null, so a type that never sets them has zero
        /// characters to check.
        /// </summary>
        public char[] ForbiddenChars { get; set; } = new char[0];
        public char[] RequiredChars { get; set; } = new char[0];
        /// <summary>
        /// MinSize 0 and MaxSize int.MaxValue are the defaults, so an unset bound does not narrow
        /// the range.
        /// </summary>
        public int MinSize { get; set; }
        public int MaxSize { get; set; } = int.MaxValue;
        public ObjectTypes UniqueObjectType { get; set; }
        public ObjectTypes UniqueObjectType2 { get; set; }
        public DetailFormViewTypes ViewType { get; set; }
        public ObjectTypes UseDetailFormFromObject { get; set; }
        public ObjectTypes MultiSelectParent { get; set; }
        public int ImageIndex { get; set; }
        /// <summary>
        /// Has no initializer, so this stays null until set, unlike the lists below.
        /// </summary>
        public Dictionary<string, int> ExtendedImageIndex { get; set; }
        public int MaxAmount { get; set; }
        public List<ChildNodeObjectType> AllowedDataItems { get; set; } = new List<ChildNodeObjectType>();
        public List<ChildNodeObjectType> RequiredCategories { get; set; } = new List<ChildNodeObjectType>();

        /// <summary>
        /// Required categories followed by the allowed data items.
        /// </summary>
        public List<ChildNodeObjectType> AllChilds
        {
            get
            {
                // Each call builds a new list, so adding to or removing from the result leaves
                // both source lists unchanged. For example, 2 required categories and 3 allowed
                // items give 5 entries, with the categories at indexes 0 and 1.
                List<ChildNodeObjectType> all = new List<ChildNodeObjectType>(RequiredCategories);
                all.AddRange(AllowedDataItems);
                return all;
            }
        }

        #endregion

        public override bool Equals(object obj)
        {
            NodeObjectType other = obj as NodeObjectType;
            // Only ObjectType is compared, so two instances with different flags but the same type
            // are equal.
            return other != null && other.ObjectType == ObjectType;
        }

        public override int GetHashCode()
        {
            // Hashes the enum's integer value, which is consistent with Equals because equal
            // instances share ObjectType.
            return (int)ObjectType;
        }

        public int CompareTo(object obj)
        {
            // The argument is cast directly: an argument of another class throws
            // InvalidCastException, and null throws NullReferenceException.
            return ((int)ObjectType).CompareTo((int)((NodeObjectType)obj).ObjectType);
        }
    }

    /// <summary>
    /// A child type allowed below an object type (ChildObjectTypes/ChildObjectType).
    /// </summary>
    public class ChildNodeObjectType : IComparable
    {
        public ObjectTypes ObjectType { get; set; }
        public ObjectTypes ChildObjectType { get; set; }
        public int OrderNum { get; set; }
        public bool ShowItemsOnly { get; set; }
        public bool DynamicHide { get; set; }
        public bool Default { get; set; }

        public override bool Equals(object obj)
        {
            ChildNodeObjectType other = obj as ChildNodeObjectType;
            // A child type counts as a duplicate only under the same parent type; the same child
            // under two parents is two entries.
            return other != null && other.ObjectType == ObjectType && other.ChildObjectType == ChildObjectType;
        }

        public override int GetHashCode()
        {
            // Hashes only the child type, which stays consistent with Equals; entries for one
            // child under different parents share a hash but are unequal.
            return (int)ChildObjectType;
        }

        public int CompareTo(object obj)
        {
            // Entries with equal OrderNum compare as 0, so List.Sort, which is unstable, may put
            // them in either order.
            return OrderNum.CompareTo(((ChildNodeObjectType)obj).OrderNum);
        }
    }
}
