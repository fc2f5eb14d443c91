/*
 * Holds one set of stored credentials: name, user, domain, encrypted password bytes, prompt and
 * privacy flags, and its security group assignments. CompareTo orders sets for sorting, either
 * alphabetically or by OrderNum. Equals compares the public fields by reflection and then hands
 * the assignment lists to SecurityParamHelper.Equals. Clone gives the copy its own assignment
 * list.
 */
using System;
using System.Collections.Generic;

using prileno.vRDCommonLib.Properties;
using prileno.vRDCommonLib.Params;
using prileno.vCCCommonLib.Security;
using System.Reflection;

namespace prileno.vRDCommonLib.Params
{
    [Serializable]
    public class CredentialsParams : System.ICloneable, IComparable
    {
        public int Id = -1;
        public int ParentId;
        public string Name = Resources.CredentialsParams_NewCredentials_Text;
        public string Description = "";
        public string UserName = "";
        public string Domain = "";
        public bool UseLocalComputer = false;
        public bool PasswordPrompt = true;
        public bool Private = true;
        public byte[] Password;
        public bool DecryptionError;
        public DateTime LastUpdate;
        public string LastUpdateBy = "";
        public int OrderNum;
        public bool SortAlpha;

        /// <summary>
        /// Kept private, so the reflection loop in Equals does not reach it; the assignments are
        /// compared separately at the end of Equals.
        /// </summary>
        private List<SecurityGroupAssignments> m_SecurityParams = new List<SecurityGroupAssignments>();
        public List<SecurityGroupAssignments> SecurityParams { get { return m_SecurityParams; } set { m_SecurityParams = value; } }

        public CredentialsParams()
        {
        }

        public string DisplayName
        {
            get
            {
                return this.Name;
            }
        }

        #region IComparable Members
        /// <summary>
        /// Vergleich, wird hier z.B. für die Sortierung verwendet
        /// </summary>
        /// <param name="obj"></param>
        /// <returns></returns>
        public int CompareTo(object obj)
        {
            // The sort mode is taken from this instance only, and the cast throws if obj is not a
            // CredentialsParams; for example, with SortAlpha false, OrderNum 2 against 5 gives a
            // negative result.
            if (this.SortAlpha)
                return Name.CompareTo(((CredentialsParams)obj).Name);
            else
                return OrderNum.CompareTo(((CredentialsParams)obj).OrderNum);
        }
        #endregion

        public override bool Equals(object obj)
        {
            if (!(obj is CredentialsParams))
                return false;
            foreach (FieldInfo f in typeof(CredentialsParams).GetFields())
            {
                if (f.Name == "SecurityParams")
                    continue;
                object f1 = f.GetValue(this), f2 = f.GetValue(obj);
                // Both sides null counts as a match, and exactly one side null counts as a
                // mismatch, so Equals is only called on a non-null value.
                if (f1 == null && f2 == null)
                    continue;
                else if (f1 == null && f2 != null)
                    return false;
                else if (f1 != null && f2 == null)
                    return false;
                else if (!f1.Equals(f2))
                    return false;
            }
            // Reached only when every public field matched, so the assignment lists decide the
            // final result.
            return SecurityParamHelper.Equals(this.SecurityParams, ((CredentialsParams)obj).SecurityParams);
        }

        public override int GetHashCode()
        {
            return base.GetHashCode();
        }

        public object Clone()
        {
            // The memberwise copy still points at the source's assignment list and shares the
            // Password array.
            CredentialsParams clone = (CredentialsParams)this.MemberwiseClone();
            if (this.SecurityParams != null)
            {
                // The list is replaced so that adding to or removing from the clone's list leaves
                // the source list unchanged.
                if (clone.SecurityParams != null)
                    clone.SecurityParams = new List<SecurityGroupAssignments>();
                // The assignment objects themselves are added by reference, not copied.
                foreach (SecurityGroupAssignments sga in this.SecurityParams)
                    clone.SecurityParams.Add(sga);
            }
            return clone;
        }
    }
}
