using System;
using System.Collections.Generic;
using System.Reflection;
using prileno.vCCCommonLib.Security;

namespace prileno.vRDCommonLib.Params
{
    /// <summary>
    /// A folder of connections, credentials or external applications.
    /// </summary>
    [Serializable]
    public class FolderParams : ICloneable, IComparable
    {
        public int Id = -1;
        public int ParentId = 0;
        public string Name = string.Empty;
        public string Description = string.Empty;
        public string ExternalIdent = string.Empty;
        public FolderTypes FolderType = FolderTypes.ConnectionFolder;
        public string ImageId = "0";
        public TabColorStyle TabColorStyle = TabColorStyle.Inherit;
        public string TabColor = string.Empty;
        /// <summary>
        /// Colour handed down from the parent folders, or "Random".
        /// </summary>
        public string InheritedTabColor = string.Empty;
        public CredentialsUsage CredentialsUsage = CredentialsUsage.Inherit;
        public int CredentialsId = 0;
        public int DefaultCredId = 0;
        public DateTime LastUpdate = DateTime.Now;
        public string LastUpdateBy = string.Empty;
        public int OrderNum = 0;
        /// <summary>
        /// Sort the items of this folder by name (true) or by OrderNum (false).
        /// </summary>
        public bool SortAlpha = true;
        /// <summary>
        /// SortAlpha of the parent folder; decides how this folder sorts among its siblings.
        /// </summary>
        public bool ParentSortAlpha = true;
        public FolderSyncParams SyncParams = new FolderSyncParams();

        private List<SecurityGroupAssignments> m_SecurityParams = new List<SecurityGroupAssignments>();
        public List<SecurityGroupAssignments> SecurityParams { get { return m_SecurityParams; } set { m_SecurityParams = value; } }

        public FolderParams()
        {
        }

        public string DisplayName
        {
            get { return this.Name; }
        }

        #region IComparable Members
        public int CompareTo(object obj)
        {
            if (this.ParentSortAlpha)
                return Name.CompareTo(((FolderParams)obj).Name);
            return OrderNum.CompareTo(((FolderParams)obj).OrderNum);
        }
        #endregion

        public override bool Equals(object obj)
        {
            if (!(obj is FolderParams))
                return false;
            foreach (FieldInfo f in typeof(FolderParams).GetFields())
            {
                object f1 = f.GetValue(this), f2 = f.GetValue(obj);
                if (f1 == null ? f2 != null : !f1.Equals(f2))
                    return false;
            }
            return SecurityParamHelper.Equals(this.SecurityParams, ((FolderParams)obj).SecurityParams);
        }

        public override int GetHashCode()
        {
            return base.GetHashCode();
        }

        /// <summary>
        /// The clone gets its own sync settings and its own assignment list.
        /// </summary>
        public object Clone()
        {
            FolderParams clone = (FolderParams)this.MemberwiseClone();
            clone.SyncParams = (FolderSyncParams)this.SyncParams.Clone();
            if (this.SecurityParams != null)
                clone.SecurityParams = new List<SecurityGroupAssignments>(this.SecurityParams);
            return clone;
        }
    }
}
