// Stand-in for the maker's shared library prileno.CommonLib (directory provider factory): the domain controllers can't be had, so a small directory kept in LDIF files answers instead.
using System;
using System.IO;

namespace prileno.CommonLib.Provider.Directory
{
    /// <summary>
    /// Opens the directory of a domain. The stand-in reads the domain's entries from
    /// &lt;domain&gt;.ldif in the folder named by the environment variable PRILENO_DIRECTORY, or else in
    /// the folder "directory" beside the application. The directory takes no sign-in, so the
    /// credentials are not checked.
    /// </summary>
    public static class GetDirProvider
    {
        public static DirProvider GetProvider(string domain)
        {
            string folder = Environment.GetEnvironmentVariable("PRILENO_DIRECTORY");
            if (string.IsNullOrEmpty(folder))
            {
                folder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "directory");
            }
            string file = Path.Combine(folder, domain.ToLowerInvariant() + ".ldif");
            if (!File.Exists(file))
            {
                throw new InvalidOperationException("The domain '" + domain + "' cannot be reached.");
            }
            return new DirProvider(File.ReadAllLines(file));
        }

        public static DirProvider GetProvider(string domain, string userName, string password)
        {
            return GetProvider(domain);
        }
    }
}
