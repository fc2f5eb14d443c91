using prileno.vRDCommonLib.Params;

namespace prileno.vRDCommonLib
{
    /// <summary>
    /// Starts the external applications of the store.
    /// </summary>
    public class ExtAppManager
    {
        public void Start(int extAppId, int credId, bool noArgs)
        {
            Start(extAppId, -1, credId, noArgs);
        }

        /// <summary>
        /// Starts the application extAppId, for the connection connId when that is above 0, as
        /// the user of the credentials credId when that is above 0.
        /// </summary>
        public void Start(int extAppId, int connId, int credId, bool noArgs)
        {
            StoreManager.StoreProvider.OpenConnection();
            ExternalAppParams extappParams = StoreManager.StoreProvider.GetExternalApplication(extAppId);
            StoreManager.StoreProvider.CloseConnection();
            if (extappParams != null)
            {
                if (credId <= 0 && connId > 0)
                {
                    CredentialsParams creds = StoreManager.GetCredentialsFromHost(connId, true);
                    credId = creds != null ? creds.Id : credId;
                }
                ConnectionManagerAccessor.ConnectionManager.StartExtApp(extappParams, noArgs, credId);
            }
        }
    }
}
