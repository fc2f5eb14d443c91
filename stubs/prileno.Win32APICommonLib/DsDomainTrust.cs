// Stand-in for the maker's shared library prileno.Win32APICommonLib (a domain trust as DsEnumerateDomainTrusts lists it); written from the callers in this program.
using System.Security.Principal;

namespace prileno.Win32APICommonLib
{
    /// <summary>
    /// A domain the machine trusts. The program reads its names; SID, flags, parent index, trust
    /// type and attributes are taken as Windows reports them.
    /// </summary>
    public class DsDomainTrust
    {
        public DsDomainTrust(string netbiosDomainName, string dnsDomainName, SecurityIdentifier domainSid, int flags, int parentIndex, int trustType, int trustAttributes)
        {
            NetbiosDomainName = netbiosDomainName ?? string.Empty;
            DnsDomainName = dnsDomainName ?? string.Empty;
        }

        public string NetbiosDomainName { get; private set; }

        public string DnsDomainName { get; private set; }

        /// <summary>The DNS name, or the NetBIOS name for a domain without one.</summary>
        public string DisplayName
        {
            get { return DnsDomainName.Length > 0 ? DnsDomainName : NetbiosDomainName; }
        }
    }
}
