// Stand-in for the maker's shared library prileno.CommonLib (licensed module entry); written from the callers in this program.
using System.Collections;

namespace prileno.CommonLib.License
{
    /// <summary>
    /// One module a licence grants: the DLL to load, the module's unique name and the licence
    /// version, with optional per-object-type limits. Description, server and client limits, the
    /// evaluation flag and the product type are taken as the licence states them; the program
    /// reads them from the licence itself (LicenseClass).
    /// </summary>
    public class LicenseModule
    {
        private readonly IDictionary m_MaxAmounts;

        /// <param name="maxAmounts">IDictionary of object type id to maximum amount, or null for no limits</param>
        public LicenseModule(string dllName, string uniqueName, string version, string description, object maxAmounts,
            int maxServers, int maxClients, bool evalLicense, ProductType productType)
        {
            DllName = dllName;
            UniqueName = uniqueName;
            Version = version;
            m_MaxAmounts = maxAmounts as IDictionary;
        }

        public string DllName { get; private set; }

        public string UniqueName { get; private set; }

        public string Version { get; private set; }

        /// <summary>
        /// int.MaxValue means no limit for that object type.
        /// </summary>
        public int GetMaxAmountForObjectType(int objectType)
        {
            return LicenseClass.GetMaxAmount(m_MaxAmounts, objectType);
        }
    }
}
