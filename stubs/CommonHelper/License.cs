// Stand-in for the maker's shared library CommonHelper (CommonHelper.License): the licence key format and its signature
// can't be had, so no key is ever read as a valid licence.
using System;

namespace CommonHelper.License
{
    /// <summary>
    /// Product types a licence grants.
    /// </summary>
    public enum ProductType
    {
        Free,
        PartialFree
    }

    /// <summary>
    /// A licence read from a licence key.
    /// </summary>
    public class LicenseClass
    {
        public ProductType ProdLicType = ProductType.Free;
        public DateTime ExpireDate = DateTime.MaxValue;
    }

    /// <summary>
    /// Reads licence keys.
    /// </summary>
    public static class LicenseHandler
    {
        /// <summary>
        /// Returns the licence of the key, or null when the key is no valid licence (always, in this stand-in).
        /// </summary>
        public static LicenseClass GetLicense(string licenseKey)
        {
            return null;
        }
    }
}
