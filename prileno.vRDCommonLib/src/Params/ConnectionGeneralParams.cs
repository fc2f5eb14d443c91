using System;

namespace prileno.vRDCommonLib.Params
{
    [Serializable]
    public class ConnectionGeneralParams : ICloneable
    {
        public string ExternalIdent = string.Empty;
        public string ConnectionName = string.Empty;
        public string ServerName = string.Empty;
        public string MACAddress = string.Empty;
        public string MgmtBoardUrl = string.Empty;
        public string Description = string.Empty;
        public ConnectionPlace ConnectionPlace = ConnectionPlace.TabView;
        public bool AutoSize = true;
        public int ResolutionX = 1024;
        public int ResolutionY = 768;
        public ConnectionProtocol DefaultProtocol = ConnectionProtocol.RDP;
        /// <summary>
        /// Id of the icon shown for the connection, kept as text.
        /// </summary>
        public string IconId = "0";
        public int PreExtAppId = 0;
        public int PostExtAppId = 0;
        /// <summary>
        /// -1 is the primary monitor.
        /// </summary>
        public int Monitor = -1;
        public TabColorStyle TabColorStyle = TabColorStyle.Inherit;
        public string TabColor = string.Empty;
        /// <summary>
        /// Colour handed down from the parent folders, or "Random".
        /// </summary>
        public string InheritedTabColor = string.Empty;
        public bool Private = false;

        public ConnectionGeneralParams()
        {
        }

        #region ICloneable Members
        public object Clone()
        {
            return this.MemberwiseClone();
        }
        #endregion

        public override bool Equals(object obj)
        {
            if (!(obj is ConnectionGeneralParams))
                return false;
            foreach (System.Reflection.FieldInfo fi in typeof(ConnectionGeneralParams).GetFields())
            {
                if (!fi.GetValue(this).Equals(fi.GetValue(obj)))
                    return false;
            }
            return true;
        }

        public override int GetHashCode()
        {
            return base.GetHashCode();
        }
    }
}
