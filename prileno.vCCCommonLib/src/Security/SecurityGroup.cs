/*
 * Group and member records. Groups sort by name, ignoring case. Members compare by group, SID,
 * domain and user name. Both types are marked serializable.
 */
using System;
using System.Collections.Generic;

namespace prileno.vCCCommonLib.Security
{
    /// <summary>
    /// A security group and its members. Group -1 is the built-in administrators group.
    /// </summary>
    [Serializable]
    public class SecurityGroup : IComparable
    {
        public int GroupId { get; set; }
        public string Groupname { get; set; } = string.Empty;
        public string Description { get; set; } = string.Empty;
        public bool BuiltInGroup { get; set; }
        public List<SecurityGroupUser> GroupUsers { get; set; } = new List<SecurityGroupUser>();

        public int CompareTo(object obj)
        {
            // Ordinal, case-insensitive, so "admins" and "Admins" sort as equal; obj must be a
            // SecurityGroup, or the cast throws.
            return string.Compare(Groupname, ((SecurityGroup)obj).Groupname, StringComparison.OrdinalIgnoreCase);
        }

        public override string ToString()
        {
            return Groupname;
        }
    }

    /// <summary>
    /// A member of a security group: a Windows account (by SID) or an internal user name.
    /// </summary>
    [Serializable]
    public class SecurityGroupUser
    {
        public int GroupId { get; set; }
        public int Id { get; set; }
        public string SID { get; set; } = string.Empty;
        public string Domain { get; set; } = string.Empty;
        public string Username { get; set; } = string.Empty;
        public SecurityGroupUserTypes UserType { get; set; }

        public override bool Equals(object obj)
        {
            SecurityGroupUser other = obj as SecurityGroupUser;
            // SID is compared case-sensitively, while domain and user name ignore case; Id and
            // UserType play no part.
            return other != null && other.GroupId == GroupId && other.SID == SID
                && string.Equals(other.Domain, Domain, StringComparison.OrdinalIgnoreCase)
                && string.Equals(other.Username, Username, StringComparison.OrdinalIgnoreCase);
        }

        public override int GetHashCode()
        {
            // Hashing only the lower-cased user name keeps members that Equals treats as equal in
            // the same bucket; a null name hashes like "".
            return (Username ?? string.Empty).ToLowerInvariant().GetHashCode();
        }
    }
}
