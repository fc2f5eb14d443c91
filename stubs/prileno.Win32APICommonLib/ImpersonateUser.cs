// Stand-in for the maker's shared library prileno.Win32APICommonLib (acting as another Windows account through LogonUser); outside Windows no account can be signed on.
using System;
using System.ComponentModel;
using System.Runtime.InteropServices;
using System.Security.Principal;

namespace prileno.Win32APICommonLib
{
    /// <summary>
    /// Signs on an account (user@domain, DOMAIN\user or a local user) and lets the thread act as
    /// it between Impersonate and Undo. The constructor throws when the sign-on fails.
    /// </summary>
    public class ImpersonateUser
    {
        private const int LOGON32_LOGON_INTERACTIVE = 2;
        private const int LOGON32_PROVIDER_DEFAULT = 0;

        private readonly IntPtr m_Token;
        private WindowsImpersonationContext m_Context;

        [DllImport("advapi32.dll", SetLastError = true, CharSet = CharSet.Unicode)]
        private static extern bool LogonUser(string userName, string domain, string password, int logonType, int logonProvider, out IntPtr token);

        [DllImport("kernel32.dll")]
        private static extern bool CloseHandle(IntPtr handle);

        public ImpersonateUser(string userName, string password)
        {
            if (Environment.OSVersion.Platform != PlatformID.Win32NT)
            {
                throw new PlatformNotSupportedException("Windows accounts can be signed on only on Windows.");
            }
            string domain = null;
            int slash = userName.IndexOf('\\');
            if (slash >= 0)
            {
                domain = userName.Substring(0, slash);
                userName = userName.Substring(slash + 1);
            }
            else if (userName.IndexOf('@') < 0)
            {
                domain = ".";
            }
            if (!LogonUser(userName, domain, password, LOGON32_LOGON_INTERACTIVE, LOGON32_PROVIDER_DEFAULT, out m_Token))
            {
                throw new Win32Exception(Marshal.GetLastWin32Error());
            }
        }

        public void Impersonate()
        {
            m_Context = new WindowsIdentity(m_Token).Impersonate();
        }

        public void Undo()
        {
            if (m_Context != null)
            {
                m_Context.Undo();
                m_Context = null;
            }
            CloseHandle(m_Token);
        }
    }
}
