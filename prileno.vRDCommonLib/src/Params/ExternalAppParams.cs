/*
 * Holds one external application entry as public fields, plus a list of security group assignments
 * that the store providers keep and read. CompareTo orders entries by DisplayName or by OrderNum,
 * depending on the SortAlpha flag the store sets from the parent folder. Equals compares every
 * public field by reflection and compares the assignment lists through SecurityParamHelper. Clone
 * copies the fields and gives the clone its own list.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using prileno.vCCCommonLib.Security;

namespace prileno.vRDCommonLib.Params
{
    /// <summary>
    /// An external application that connections can start before, after or instead of a session.
    /// </summary>
    [Serializable]
    public class ExternalAppParams : ICloneable, IComparable
    {
        /// <summary>
        /// Stays -1 until a store adds the item, when AddNewExternalApplication sets it from the
        /// store's id counter.
        /// </summary>
        public int Id = -1;
        public int ParentId;
        public string DisplayName = string.Empty;
        public string FileName = string.Empty;
        public string Arguments = string.Empty;
        public string ImageId = "0";
        public bool WaitForExit = false;
        public bool TryToIntegrate = false;
        public bool UseShellExecute = false;
        /// <summary>
        /// Milliseconds to wait for the application's window before and at most while integrating it.
        /// </summary>
        public int MinimumWaitIntegrate = 1000;
        public int MaximumWaitIntegrate = 10000;
        /// <summary>
        /// Seconds to wait for the application to exit when WaitForExit is set.
        /// </summary>
        public int MaximumWaitExit = 60;
        public string WorkDir = string.Empty;
        /// <summary>
        /// Set when the object is built and compared by Equals, so two otherwise equal new
        /// instances differ unless this value is copied over.
        /// </summary>
        public DateTime LastUpdate = DateTime.Now;
        public string LastUpdateBy = string.Empty;
        public int OrderNum;
        public bool SortAlpha;

        private List<SecurityGroupAssignments> m_SecurityParams = new List<SecurityGroupAssignments>();
        public List<SecurityGroupAssignments> SecurityParams { get { return m_SecurityParams; } set { m_SecurityParams = value; } }

        public ExternalAppParams()
        {
        }

        #region IComparable Members
        public int CompareTo(object obj)
        {
            // obj must be an ExternalAppParams, or the cast throws. With SortAlpha, names compare
            // through string.CompareTo; without it, OrderNum 3 sorts before 10.
            if (this.SortAlpha)
                return DisplayName.CompareTo(((ExternalAppParams)obj).DisplayName);
            return OrderNum.CompareTo(((ExternalAppParams)obj).OrderNum);
        }
        #endregion

        public override bool Equals(object obj)
        {
            if (!(obj is ExternalAppParams))
                return false;
            // GetFields returns public fields only, so the private m_SecurityParams is skipped
            // here and compared through the property below.
            foreach (FieldInfo f in typeof(ExternalAppParams).GetFields())
            {
                object f1 = f.GetValue(this), f2 = f.GetValue(obj);
                if (f1 == null ? f2 != null : !f1.Equals(f2))
                    return false;
            }
            return SecurityParamHelper.Equals(this.SecurityParams, ((ExternalAppParams)obj).SecurityParams);
        }

        public override int GetHashCode()
        {
            return base.GetHashCode();
        }

        public object Clone()
        {
            ExternalAppParams clone = (ExternalAppParams)this.MemberwiseClone();
            // The new list holds the same assignment objects. Only the list itself is separate, so
            // adding to or removing from one list leaves the other alone.
            if (this.SecurityParams != null)
                clone.SecurityParams = new List<SecurityGroupAssignments>(this.SecurityParams);
            return clone;
        }
    }
}
