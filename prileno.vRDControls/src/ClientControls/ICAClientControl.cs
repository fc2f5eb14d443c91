using prileno.vRDCommonLib.Params;

namespace prileno.vRDCommonLib.Controls
{
    /// <summary>
    /// The Citrix (ICA) client of a connection.
    /// </summary>
    public class ICAClientControl : RemoteClientControlBase
    {
        public ICAClientControl(ConnectionParams connParams)
            : base("ICA", connParams, connParams.Port)
        {
        }

        public static string GetVersion()
        {
            return GetClientVersion();
        }
    }
}
