// Stand-in for the maker's shared library CommonHelper (CommonHelper.Directory, LDAP access): hands the work on to the directory stand-in of prileno.CommonLib.
using System.Collections.Specialized;
using Provider = prileno.CommonLib.Provider.Directory;

namespace CommonHelper.Directory
{
    public enum DirSearchType
    {
        Base = Provider.DirSearchType.Base,
        OneLevel = Provider.DirSearchType.OneLevel,
        SubTree = Provider.DirSearchType.SubTree
    }

    /// <summary>
    /// Opens the directory of a domain.
    /// </summary>
    public static class GetDirProvider
    {
        public static DirProvider GetProvider(string domain)
        {
            return new DirProvider(Provider.GetDirProvider.GetProvider(domain), Provider.GetDirProvider.GetProvider(domain));
        }

        public static DirProvider GetProvider(string domain, string userName, string password)
        {
            return new DirProvider(Provider.GetDirProvider.GetProvider(domain, userName, password), Provider.GetDirProvider.GetProvider(domain, userName, password));
        }
    }

    /// <summary>
    /// Reads one object (SetDirObject) or walks the results of a search (SearchDirObject, SetNextSearchObject).
    /// </summary>
    public class DirProvider
    {
        private readonly Provider.DirProvider m_Search;
        private readonly Provider.DirProvider m_Object;

        internal DirProvider(Provider.DirProvider search, Provider.DirProvider dirObject)
        {
            m_Search = search;
            m_Object = dirObject;
        }

        public int SearchDirObject(string filter, string searchBase, DirSearchType searchType, string[] properties, bool cacheResults)
        {
            return m_Search.SearchDirObject(filter, searchBase, (Provider.DirSearchType)searchType, properties, cacheResults);
        }

        public bool SetNextSearchObject() => m_Search.SetNextSearchObject();
        public string GetStringForSearchObject(string property) => m_Search.GetStringForSearchObject(property);
        public byte[] GetByteArrayForSearchObject(string property) => m_Search.GetByteArrayForSearchObject(property);
        public StringCollection GetStringCollectionForSearchObject(string property) => m_Search.GetStringCollectionForSearchObject(property);
        public int GetInt32ForSearchObject(string property) => ToInt32(m_Search.GetStringForSearchObject(property));

        /// <summary>
        /// Reads the object with the distinguished name; false when it doesn't exist.
        /// </summary>
        public bool SetDirObject(string distinguishedName)
        {
            return m_Object.SearchDirObject("(objectClass=*)", distinguishedName, Provider.DirSearchType.Base, null, false) > 0;
        }

        public string GetStringForObject(string property) => m_Object.GetStringForSearchObject(property);
        public byte[] GetByteArrayForObject(string property) => m_Object.GetByteArrayForSearchObject(property);
        public StringCollection GetStringCollectionForObject(string property) => m_Object.GetStringCollectionForSearchObject(property);
        public int GetInt32ForObject(string property) => ToInt32(m_Object.GetStringForSearchObject(property));

        private static int ToInt32(string value)
        {
            int result;
            return int.TryParse(value, out result) ? result : 0;
        }
    }
}
