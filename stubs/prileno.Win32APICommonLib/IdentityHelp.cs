// Stand-in for the maker's shared library prileno.Win32APICommonLib (listing the domains this machine trusts); on Linux it lists none.
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Security.Principal;

namespace prileno.Win32APICommonLib
{
    public static class IdentityHelp
    {
        private const int DS_DOMAIN_VALID_FLAGS = 0x3F;

        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
        private struct DS_DOMAIN_TRUSTS
        {
            public string NetbiosDomainName;
            public string DnsDomainName;
            public int Flags;
            public int ParentIndex;
            public int TrustType;
            public int TrustAttributes;
            public IntPtr DomainSid;
            public Guid DomainGuid;
        }

        [DllImport("netapi32.dll", CharSet = CharSet.Unicode)]
        private static extern int DsEnumerateDomainTrusts(string serverName, int flags, out IntPtr domains, out int domainCount);

        [DllImport("netapi32.dll")]
        private static extern int NetApiBufferFree(IntPtr buffer);

        /// <summary>
        /// Every domain the machine trusts (DsEnumerateDomainTrusts); none outside Windows.
        /// </summary>
        public static DsDomainTrust[] AllTrustedDomains
        {
            get
            {
                List<DsDomainTrust> trusts = new List<DsDomainTrust>();
                if (Environment.OSVersion.Platform != PlatformID.Win32NT)
                {
                    return trusts.ToArray();
                }
                IntPtr buffer;
                int count;
                int error = DsEnumerateDomainTrusts(null, DS_DOMAIN_VALID_FLAGS, out buffer, out count);
                if (error != 0)
                {
                    throw new System.ComponentModel.Win32Exception(error);
                }
                try
                {
                    int size = Marshal.SizeOf(typeof(DS_DOMAIN_TRUSTS));
                    for (int i = 0; i < count; i++)
                    {
                        DS_DOMAIN_TRUSTS trust = (DS_DOMAIN_TRUSTS)Marshal.PtrToStructure(new IntPtr(buffer.ToInt64() + i * size), typeof(DS_DOMAIN_TRUSTS));
                        SecurityIdentifier sid = trust.DomainSid == IntPtr.Zero ? null : new SecurityIdentifier(trust.DomainSid);
                        // The SID, flags, parent index, trust type and attributes read here are
                        // passed on, but the DsDomainTrust of this stub keeps only the two names.
                        trusts.Add(new DsDomainTrust(trust.NetbiosDomainName, trust.DnsDomainName, sid, trust.Flags, trust.ParentIndex, trust.TrustType, trust.TrustAttributes));
                    }
                }
                finally
                {
                    NetApiBufferFree(buffer);
                }
                return trusts.ToArray();
            }
        }
    }
}
