using System;
using System.Collections.Generic;
using prileno.vCCAPI;
using prileno.vCCAPI.TabPage;

namespace prileno.vCCCommonLib.Factory
{
    /// <summary>
    /// One permission ident of an object type (Permissions/ItemSecurity or GlobalSecurity).
    /// </summary>
    public class ItemSecurityType : IComparable
    {
        public ItemSecurityType()
        {
        }

        public ItemSecurityType(ObjectTypes objectType, string securityIdent, string resourceText, int orderNum, string groupText, int groupOrderNum, bool isStandard)
        {
            ObjectType = objectType;
            SecurityIdent = securityIdent;
            ResourceText = resourceText;
            OrderNum = orderNum;
            GroupText = groupText;
            GroupOrderNum = groupOrderNum;
            IsStandard = isStandard;
        }

        public ObjectTypes ObjectType { get; set; }
        public string SecurityIdent { get; set; } = string.Empty;
        public string ResourceText { get; set; } = string.Empty;
        public int OrderNum { get; set; }
        public string GroupText { get; set; } = string.Empty;
        public int GroupOrderNum { get; set; }
        public bool IsStandard { get; set; }
        public List<string> DependentIdentOn { get; set; }
        public List<string> DependentIdentOff { get; set; }

        public override bool Equals(object obj)
        {
            ItemSecurityType other = obj as ItemSecurityType;
            return other != null && other.ObjectType == ObjectType && other.SecurityIdent == SecurityIdent;
        }

        public override int GetHashCode()
        {
            return SecurityIdent.GetHashCode();
        }

        public int CompareTo(object obj)
        {
            ItemSecurityType other = (ItemSecurityType)obj;
            int group = GroupOrderNum.CompareTo(other.GroupOrderNum);
            return group != 0 ? group : OrderNum.CompareTo(other.OrderNum);
        }

        public override string ToString()
        {
            return ResourceText;
        }
    }

    /// <summary>
    /// An object type a role may see, with the tab pages it may open there.
    /// </summary>
    [Serializable]
    public class SecurityObjectType
    {
        public SecurityObjectType(int typeId, TabPageSecurityTypes tabPageRestriction)
        {
            TypeId = typeId;
            TabPageRestriction = tabPageRestriction;
        }

        public int TypeId { get; set; }
        public TabPageSecurityTypes TabPageRestriction { get; set; }
        /// <summary>Ids of the single items the role may see when the type has single permissions.</summary>
        public System.Collections.ArrayList SecurityForDataItems { get; set; } = new System.Collections.ArrayList();
        /// <summary>Every single item of the type with its permission (SecurityDataItem).</summary>
        public System.Collections.Generic.List<prileno.vCCCommonLib.Security.SecurityDataItem> SecurityForDataItemsAll { get; set; } = new System.Collections.Generic.List<prileno.vCCCommonLib.Security.SecurityDataItem>();
    }

    public enum logonMethodTypes
    {
        integrated = 0,
        domain = 1,
        password = 2
    }

    /// <summary>
    /// Account data a user without roles can hand to an administrator (serialized to XML).
    /// </summary>
    [Serializable]
    public class AccountInfo
    {
        public string Description { get; set; }
        public string DisplayName { get; set; }
        public string DistinguishedName { get; set; }
        public string Domain { get; set; }
        public string Sid { get; set; }
    }
}
