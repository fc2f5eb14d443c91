using System;

namespace prileno.vRDCommonLib.Params
{
    /// <summary>
    /// A quick connect entry kept in the preferences.
    /// </summary>
    [Serializable]
    public class QuickConnectItem
    {
        public ConnectionPlace ConnectionPlace;
    }
}
