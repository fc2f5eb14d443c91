/*
 * Holds one assignment of a security group to a data object, given by its id, object type and
 * external id, together with a list of security identifiers. Equals compares the ids and the
 * identifier lists and ignores GroupName. GetHashCode uses only the four id fields, so equal
 * objects always produce the same hash. Clone gives the copy its own identifier list.
 */
namespace prileno.vCCCommonLib.Security {

    using System;
    using System.Collections.Generic;
    using prileno.vCCAPI;

    public class SecurityGroupAssignments : System.ICloneable {

        private Int32 m_DataId;
        private ObjectTypes m_ObjectType;
        /// <summary>
        /// ExternalId starts as an empty string, not null. GroupName and SecurityIdents start as
        /// null.
        /// </summary>
        private string m_ExternalId = String.Empty;
        private Int32 m_GroupId;
        private string m_GroupName;
        private List<String> m_SecurityIdents;                

        // Properties
        public Int32 DataId {
            get { return m_DataId; }
            set { m_DataId = value; }
        }
        public ObjectTypes ObjectType {
            get { return m_ObjectType; }
            set { m_ObjectType = value; }
        }
        public String ExternalId {
            get { return m_ExternalId; }
            set { m_ExternalId = value; }
        }
        public Int32 GroupId {
            get { return m_GroupId; }
            set { m_GroupId = value; }
        }
        public string GroupName {
            get { return m_GroupName; }
            set { m_GroupName = value; }
        }
        public List<string> SecurityIdents {
            get { return m_SecurityIdents; }
            set { m_SecurityIdents = value; }
        }        
      
        // Overrides
        public override bool Equals(object obj) {
        
            if (!(obj is SecurityGroupAssignments)) {
                return false;
            }

            SecurityGroupAssignments assignment = (SecurityGroupAssignments)obj;
            
            // The string == operator compares ExternalId by value and also copes with null on
            // either side.
            if (assignment.DataId == this.DataId &&
                assignment.GroupId == this.GroupId &&
                assignment.ObjectType == this.ObjectType &&
                assignment.ExternalId == this.ExternalId) {                

                // Both lists null counts as equal, and exactly one list null counts as unequal.
                // After these checks both lists are known to be non-null.
                if (assignment.SecurityIdents == null && this.SecurityIdents == null) {
                    return true;
                }

                if (assignment.SecurityIdents != null && this.SecurityIdents == null) {
                    return false;
                }

                if (assignment.SecurityIdents == null && this.SecurityIdents != null) {
                    return false;
                }

                // The lists match when they have the same count and every identifier of the other
                // list occurs in this one, in any order. Repeated identifiers are not counted, so
                // [a,a,b] and [a,b,b] compare equal.
                if (assignment.SecurityIdents.Count != this.SecurityIdents.Count) {
                    return false;
                }

                foreach (String ident in assignment.SecurityIdents) {
                    if (!this.SecurityIdents.Contains(ident)) {
                        return false;
                    }
                }

                return true;
            }

            return false;
        }
  
        public override int GetHashCode() {
            unchecked {
                // With DataId 1, GroupId 2 and ObjectType 0: 17*31+1 = 528, 528*31+2 = 16370,
                // 16370*31+0 = 507470, and the ExternalId hash is added after one more
                // multiplication by 31. unchecked lets large values wrap around instead of
                // throwing.
                int hash = 17;
                hash = hash * 31 + m_DataId.GetHashCode();
                hash = hash * 31 + m_GroupId.GetHashCode();
                hash = hash * 31 + m_ObjectType.GetHashCode();
                hash = hash * 31 + (m_ExternalId == null ? 0 : m_ExternalId.GetHashCode());
                return hash;
            }
        }

        // ICloneable
        public object Clone() {

            // MemberwiseClone copies every field, so the copy would share the original's list.
            // Replacing it with a new list means changes to one object's identifiers do not show
            // up in the other. A null list stays null.
            SecurityGroupAssignments obj = (SecurityGroupAssignments)this.MemberwiseClone();
           
            if (this.SecurityIdents != null) {
                obj.SecurityIdents = new List<String>();
                foreach (String lSecIdent in this.SecurityIdents) {
                    obj.SecurityIdents.Add(lSecIdent);
                }
            }

            return obj;
        }
    }
}
