using System;
using System.Collections.Generic;

namespace CloudAdminAPI.Security
{
    /// <summary>
    /// Kinds of member of a security group.
    /// </summary>
    public enum SecurityGroupUserTypes
    {
        AD,
        Local,
        Internal
    }

    /// <summary>
    /// Kinds of console user.
    /// </summary>
    public enum SecurityUserTypes
    {
        Domain,
        Local,
        Internal
    }

    /// <summary>
    /// A security group with its members; built-in groups come first, then by name.
    /// </summary>
    public class SecurityGroup : IComparable<SecurityGroup>
    {
        public static readonly Guid AdminGroupId = new Guid("6a1c0004-0000-4000-8000-000000000001");

        public Guid GroupId;
        public string Groupname = string.Empty;
        public string Description = string.Empty;
        public bool BuiltInGroup;
        public List<SecurityGroupUsers> GroupUsers = new List<SecurityGroupUsers>();

        public int CompareTo(SecurityGroup other)
        {
            if (BuiltInGroup != other.BuiltInGroup)
                return BuiltInGroup ? -1 : 1;
            return string.Compare(Groupname, other.Groupname, StringComparison.CurrentCultureIgnoreCase);
        }
    }

    /// <summary>
    /// A member of a security group: the same member when group, type, domain and name (or SID) are.
    /// </summary>
    public class SecurityGroupUsers
    {
        public Guid GroupId;
        public SecurityGroupUserTypes UserType;
        public string Username = string.Empty;
        public string Domain = string.Empty;
        public string SID = string.Empty;

        public override bool Equals(object obj)
        {
            var other = obj as SecurityGroupUsers;
            return other != null && GroupId == other.GroupId && UserType == other.UserType
                && (!string.IsNullOrEmpty(SID) && SID == other.SID
                    || string.Equals(Domain, other.Domain, StringComparison.OrdinalIgnoreCase) && string.Equals(Username, other.Username, StringComparison.OrdinalIgnoreCase));
        }

        public override int GetHashCode()
        {
            return GroupId.GetHashCode();
        }
    }

    /// <summary>
    /// The rights a group has on an item (Guid.Empty: global rights).
    /// </summary>
    public class SecurityGroupAssignments
    {
        public Guid GroupId;
        public Guid ItemId;
        public string GroupName = string.Empty;
        public List<string> SecurityIdents = new List<string>();
    }
}
